<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComPropEdit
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PrpFrm = New System.Windows.Forms.GroupBox()
        Me.PrpLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ObjTyp = New System.Windows.Forms.Label()
        Me.TypLbl = New System.Windows.Forms.Label()
        Me.LnkLbl = New System.Windows.Forms.Label()
        Me.FilLbl = New System.Windows.Forms.Label()
        Me.LnkFil = New System.Windows.Forms.Label()
        Me.FilSel = New System.Windows.Forms.Button()
        Me.AreLbl = New System.Windows.Forms.Label()
        Me.LnkAre = New System.Windows.Forms.TextBox()
        Me.ObjLok = New System.Windows.Forms.CheckBox()
        Me.PthLbl = New System.Windows.Forms.Label()
        Me.PthRel = New System.Windows.Forms.RadioButton()
        Me.PthAbs = New System.Windows.Forms.RadioButton()
        Me.LnkTyp = New System.Windows.Forms.Label()
        Me.DatLbl = New System.Windows.Forms.Label()
        Me.LstDat = New System.Windows.Forms.Label()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.OptFrm = New System.Windows.Forms.GroupBox()
        Me.OptLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.UpdLnk = New System.Windows.Forms.CheckBox()
        Me.AreLim = New System.Windows.Forms.TextBox()
        Me.LimLbl = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PrpFrm.SuspendLayout()
        Me.PrpLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.OptFrm.SuspendLayout()
        Me.OptLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.AutoSize = True
        Me.GroupBox1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 100)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(200, 100)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TableLayoutPanel1.SetColumnSpan(Me.Label1, 2)
        Me.Label1.Location = New System.Drawing.Point(3, 40)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(194, 20)
        Me.Label1.TabIndex = 25
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(3, 6)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Object Type:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PrpFrm
        '
        Me.PrpFrm.BackColor = System.Drawing.SystemColors.Control
        Me.PrpFrm.Controls.Add(Me.PrpLyo)
        Me.PrpFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.PrpFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PrpFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrpFrm.Name = "PrpFrm"
        Me.PrpFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrpFrm.Size = New System.Drawing.Size(278, 236)
        Me.PrpFrm.TabIndex = 1
        Me.PrpFrm.TabStop = False
        Me.PrpFrm.Text = "Properties"
        '
        'PrpLyo
        '
        Me.PrpLyo.AutoSize = True
        Me.PrpLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrpLyo.ColumnCount = 4
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrpLyo.Controls.Add(Me.ObjTyp, 1, 0)
        Me.PrpLyo.Controls.Add(Me.TypLbl, 0, 0)
        Me.PrpLyo.Controls.Add(Me.LnkLbl, 0, 1)
        Me.PrpLyo.Controls.Add(Me.FilLbl, 0, 2)
        Me.PrpLyo.Controls.Add(Me.LnkFil, 1, 2)
        Me.PrpLyo.Controls.Add(Me.FilSel, 3, 2)
        Me.PrpLyo.Controls.Add(Me.AreLbl, 0, 4)
        Me.PrpLyo.Controls.Add(Me.LnkAre, 1, 4)
        Me.PrpLyo.Controls.Add(Me.ObjLok, 1, 7)
        Me.PrpLyo.Controls.Add(Me.PthLbl, 0, 3)
        Me.PrpLyo.Controls.Add(Me.PthRel, 2, 3)
        Me.PrpLyo.Controls.Add(Me.PthAbs, 1, 3)
        Me.PrpLyo.Controls.Add(Me.LnkTyp, 1, 1)
        Me.PrpLyo.Controls.Add(Me.DatLbl, 0, 6)
        Me.PrpLyo.Controls.Add(Me.LstDat, 1, 6)
        Me.PrpLyo.Controls.Add(Me.AreLim, 1, 5)
        Me.PrpLyo.Controls.Add(Me.LimLbl, 0, 5)
        Me.PrpLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrpLyo.Name = "PrpLyo"
        Me.PrpLyo.RowCount = 8
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.Size = New System.Drawing.Size(272, 217)
        Me.PrpLyo.TabIndex = 0
        '
        'ObjTyp
        '
        Me.ObjTyp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ObjTyp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrpLyo.SetColumnSpan(Me.ObjTyp, 2)
        Me.ObjTyp.Location = New System.Drawing.Point(74, 3)
        Me.ObjTyp.Margin = New System.Windows.Forms.Padding(3)
        Me.ObjTyp.Name = "ObjTyp"
        Me.ObjTyp.Size = New System.Drawing.Size(159, 20)
        Me.ObjTyp.TabIndex = 25
        Me.ObjTyp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TypLbl
        '
        Me.TypLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TypLbl.AutoSize = True
        Me.TypLbl.BackColor = System.Drawing.SystemColors.Control
        Me.TypLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.TypLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.TypLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TypLbl.Location = New System.Drawing.Point(3, 6)
        Me.TypLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.TypLbl.Name = "TypLbl"
        Me.TypLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TypLbl.Size = New System.Drawing.Size(68, 13)
        Me.TypLbl.TabIndex = 6
        Me.TypLbl.Text = "Object Type:"
        Me.TypLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LnkLbl
        '
        Me.LnkLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LnkLbl.AutoSize = True
        Me.LnkLbl.BackColor = System.Drawing.SystemColors.Control
        Me.LnkLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.LnkLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LnkLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LnkLbl.Location = New System.Drawing.Point(14, 32)
        Me.LnkLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.LnkLbl.Name = "LnkLbl"
        Me.LnkLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LnkLbl.Size = New System.Drawing.Size(57, 13)
        Me.LnkLbl.TabIndex = 14
        Me.LnkLbl.Text = "Link Type:"
        Me.LnkLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FilLbl
        '
        Me.FilLbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilLbl.AutoSize = True
        Me.FilLbl.BackColor = System.Drawing.SystemColors.Control
        Me.FilLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.FilLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.FilLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FilLbl.Location = New System.Drawing.Point(10, 55)
        Me.FilLbl.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.FilLbl.Name = "FilLbl"
        Me.FilLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FilLbl.Size = New System.Drawing.Size(61, 13)
        Me.FilLbl.TabIndex = 17
        Me.FilLbl.Text = "Linked File:"
        Me.FilLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LnkFil
        '
        Me.LnkFil.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LnkFil.BackColor = System.Drawing.SystemColors.Control
        Me.LnkFil.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrpLyo.SetColumnSpan(Me.LnkFil, 2)
        Me.LnkFil.Cursor = System.Windows.Forms.Cursors.Default
        Me.LnkFil.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LnkFil.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LnkFil.Location = New System.Drawing.Point(74, 55)
        Me.LnkFil.Margin = New System.Windows.Forms.Padding(3)
        Me.LnkFil.Name = "LnkFil"
        Me.LnkFil.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LnkFil.Size = New System.Drawing.Size(159, 35)
        Me.LnkFil.TabIndex = 16
        '
        'FilSel
        '
        Me.FilSel.AutoSize = True
        Me.FilSel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FilSel.BackColor = System.Drawing.SystemColors.Control
        Me.FilSel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FilSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FilSel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.FilSel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FilSel.Location = New System.Drawing.Point(239, 55)
        Me.FilSel.Name = "FilSel"
        Me.FilSel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FilSel.Size = New System.Drawing.Size(30, 22)
        Me.FilSel.TabIndex = 18
        Me.FilSel.Text = "..."
        Me.FilSel.UseVisualStyleBackColor = True
        '
        'AreLbl
        '
        Me.AreLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.AreLbl.AutoSize = True
        Me.AreLbl.BackColor = System.Drawing.SystemColors.Control
        Me.AreLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.AreLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.AreLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AreLbl.Location = New System.Drawing.Point(4, 124)
        Me.AreLbl.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.AreLbl.Name = "AreLbl"
        Me.AreLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AreLbl.Size = New System.Drawing.Size(67, 13)
        Me.AreLbl.TabIndex = 19
        Me.AreLbl.Text = "Linked Area:"
        Me.AreLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LnkAre
        '
        Me.LnkAre.AcceptsReturn = True
        Me.LnkAre.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LnkAre.BackColor = System.Drawing.SystemColors.Window
        Me.PrpLyo.SetColumnSpan(Me.LnkAre, 2)
        Me.LnkAre.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.LnkAre.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LnkAre.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LnkAre.Location = New System.Drawing.Point(74, 119)
        Me.LnkAre.MaxLength = 0
        Me.LnkAre.Name = "LnkAre"
        Me.LnkAre.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LnkAre.Size = New System.Drawing.Size(159, 20)
        Me.LnkAre.TabIndex = 20
        '
        'ObjLok
        '
        Me.ObjLok.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ObjLok.AutoSize = True
        Me.PrpLyo.SetColumnSpan(Me.ObjLok, 2)
        Me.ObjLok.Location = New System.Drawing.Point(74, 197)
        Me.ObjLok.Name = "ObjLok"
        Me.ObjLok.Size = New System.Drawing.Size(150, 17)
        Me.ObjLok.TabIndex = 12
        Me.ObjLok.Text = "Lock Object (No Updates)"
        Me.ObjLok.UseVisualStyleBackColor = True
        '
        'PthLbl
        '
        Me.PthLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.PthLbl.AutoSize = True
        Me.PthLbl.BackColor = System.Drawing.SystemColors.Control
        Me.PthLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.PthLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.PthLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PthLbl.Location = New System.Drawing.Point(20, 99)
        Me.PthLbl.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.PthLbl.Name = "PthLbl"
        Me.PthLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PthLbl.Size = New System.Drawing.Size(51, 13)
        Me.PthLbl.TabIndex = 21
        Me.PthLbl.Text = "File Path:"
        Me.PthLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PthRel
        '
        Me.PthRel.AutoSize = True
        Me.PthRel.Location = New System.Drawing.Point(146, 96)
        Me.PthRel.Name = "PthRel"
        Me.PthRel.Size = New System.Drawing.Size(64, 17)
        Me.PthRel.TabIndex = 22
        Me.PthRel.TabStop = True
        Me.PthRel.Text = "Relative"
        Me.PthRel.UseVisualStyleBackColor = True
        '
        'PthAbs
        '
        Me.PthAbs.AutoSize = True
        Me.PthAbs.Location = New System.Drawing.Point(74, 96)
        Me.PthAbs.Name = "PthAbs"
        Me.PthAbs.Size = New System.Drawing.Size(66, 17)
        Me.PthAbs.TabIndex = 23
        Me.PthAbs.TabStop = True
        Me.PthAbs.Text = "Absolute"
        Me.PthAbs.UseVisualStyleBackColor = True
        '
        'LnkTyp
        '
        Me.LnkTyp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LnkTyp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrpLyo.SetColumnSpan(Me.LnkTyp, 2)
        Me.LnkTyp.Location = New System.Drawing.Point(74, 29)
        Me.LnkTyp.Margin = New System.Windows.Forms.Padding(3)
        Me.LnkTyp.Name = "LnkTyp"
        Me.LnkTyp.Size = New System.Drawing.Size(159, 20)
        Me.LnkTyp.TabIndex = 24
        Me.LnkTyp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DatLbl
        '
        Me.DatLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DatLbl.AutoSize = True
        Me.DatLbl.BackColor = System.Drawing.SystemColors.Control
        Me.DatLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.DatLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DatLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DatLbl.Location = New System.Drawing.Point(15, 176)
        Me.DatLbl.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.DatLbl.Name = "DatLbl"
        Me.DatLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DatLbl.Size = New System.Drawing.Size(56, 13)
        Me.DatLbl.TabIndex = 26
        Me.DatLbl.Text = "Last Date:"
        Me.DatLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LstDat
        '
        Me.LstDat.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LstDat.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrpLyo.SetColumnSpan(Me.LstDat, 2)
        Me.LstDat.Location = New System.Drawing.Point(74, 171)
        Me.LstDat.Margin = New System.Windows.Forms.Padding(3)
        Me.LstDat.Name = "LstDat"
        Me.LstDat.Size = New System.Drawing.Size(159, 20)
        Me.LstDat.TabIndex = 27
        Me.LstDat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(23, 290)
        Me.BtnLyo.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(237, 34)
        Me.BtnLyo.TabIndex = 7
        '
        'Accept
        '
        Me.Accept.BackColor = System.Drawing.SystemColors.Control
        Me.Accept.Cursor = System.Windows.Forms.Cursors.Default
        Me.Accept.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Accept.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Accept.Size = New System.Drawing.Size(73, 28)
        Me.Accept.TabIndex = 3
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel.Location = New System.Drawing.Point(82, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel.Size = New System.Drawing.Size(73, 28)
        Me.Cancel.TabIndex = 4
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
        Me.ShoHlp.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ShoHlp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShoHlp.Location = New System.Drawing.Point(161, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShoHlp.Size = New System.Drawing.Size(73, 28)
        Me.ShoHlp.TabIndex = 5
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.OptFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.PrpFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(284, 324)
        Me.FrmLyo.TabIndex = 7
        '
        'OptFrm
        '
        Me.OptFrm.BackColor = System.Drawing.SystemColors.Control
        Me.OptFrm.Controls.Add(Me.OptLyo)
        Me.OptFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.OptFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptFrm.Location = New System.Drawing.Point(3, 245)
        Me.OptFrm.Name = "OptFrm"
        Me.OptFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptFrm.Size = New System.Drawing.Size(278, 42)
        Me.OptFrm.TabIndex = 8
        Me.OptFrm.TabStop = False
        Me.OptFrm.Text = "Options"
        '
        'OptLyo
        '
        Me.OptLyo.AutoSize = True
        Me.OptLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OptLyo.ColumnCount = 1
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.Controls.Add(Me.UpdLnk, 1, 0)
        Me.OptLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptLyo.Location = New System.Drawing.Point(3, 16)
        Me.OptLyo.Name = "OptLyo"
        Me.OptLyo.RowCount = 1
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.OptLyo.Size = New System.Drawing.Size(272, 23)
        Me.OptLyo.TabIndex = 0
        '
        'UpdLnk
        '
        Me.UpdLnk.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.UpdLnk.AutoSize = True
        Me.UpdLnk.Location = New System.Drawing.Point(3, 3)
        Me.UpdLnk.Name = "UpdLnk"
        Me.UpdLnk.Size = New System.Drawing.Size(209, 17)
        Me.UpdLnk.TabIndex = 12
        Me.UpdLnk.Text = "Update Linked Object On Dialog Close"
        Me.UpdLnk.UseVisualStyleBackColor = True
        '
        'AreLim
        '
        Me.AreLim.AcceptsReturn = True
        Me.AreLim.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AreLim.BackColor = System.Drawing.SystemColors.Window
        Me.PrpLyo.SetColumnSpan(Me.AreLim, 2)
        Me.AreLim.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.AreLim.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.AreLim.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AreLim.Location = New System.Drawing.Point(74, 145)
        Me.AreLim.MaxLength = 0
        Me.AreLim.Name = "AreLim"
        Me.AreLim.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AreLim.Size = New System.Drawing.Size(159, 20)
        Me.AreLim.TabIndex = 28
        '
        'LimLbl
        '
        Me.LimLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LimLbl.AutoSize = True
        Me.LimLbl.BackColor = System.Drawing.SystemColors.Control
        Me.LimLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.LimLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LimLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LimLbl.Location = New System.Drawing.Point(6, 150)
        Me.LimLbl.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.LimLbl.Name = "LimLbl"
        Me.LimLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LimLbl.Size = New System.Drawing.Size(65, 13)
        Me.LimLbl.TabIndex = 29
        Me.LimLbl.Text = "Area Limiter:"
        Me.LimLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ComPropEdit
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(290, 330)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 360)
        Me.Name = "ComPropEdit"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Link2CAD Link Properties"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.PrpFrm.ResumeLayout(False)
        Me.PrpFrm.PerformLayout()
        Me.PrpLyo.ResumeLayout(False)
        Me.PrpLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.OptFrm.ResumeLayout(False)
        Me.OptFrm.PerformLayout()
        Me.OptLyo.ResumeLayout(False)
        Me.OptLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents PrpFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrpLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ObjTyp As System.Windows.Forms.Label
    Public WithEvents TypLbl As System.Windows.Forms.Label
    Public WithEvents LnkLbl As System.Windows.Forms.Label
    Public WithEvents FilLbl As System.Windows.Forms.Label
    Public WithEvents LnkFil As System.Windows.Forms.Label
    Public WithEvents FilSel As System.Windows.Forms.Button
    Public WithEvents AreLbl As System.Windows.Forms.Label
    Public WithEvents LnkAre As System.Windows.Forms.TextBox
    Friend WithEvents ObjLok As System.Windows.Forms.CheckBox
    Public WithEvents PthLbl As System.Windows.Forms.Label
    Friend WithEvents PthRel As System.Windows.Forms.RadioButton
    Friend WithEvents PthAbs As System.Windows.Forms.RadioButton
    Friend WithEvents LnkTyp As System.Windows.Forms.Label
    Public WithEvents DatLbl As System.Windows.Forms.Label
    Friend WithEvents LstDat As System.Windows.Forms.Label
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents OptFrm As System.Windows.Forms.GroupBox
    Friend WithEvents OptLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents UpdLnk As System.Windows.Forms.CheckBox
    Public WithEvents AreLim As System.Windows.Forms.TextBox
    Public WithEvents LimLbl As System.Windows.Forms.Label

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LayLibrarian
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LayLibrarian))
        Me.LayLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.RgtPan = New System.Windows.Forms.Panel()
        Me.PrpFrm = New System.Windows.Forms.GroupBox()
        Me.PrpTrn = New System.Windows.Forms.Button()
        Me.PrpNop = New System.Windows.Forms.Button()
        Me.PrpPlt = New System.Windows.Forms.Button()
        Me.PrpLwt = New System.Windows.Forms.Button()
        Me.PrpLtp = New System.Windows.Forms.Button()
        Me.PrpUnl = New System.Windows.Forms.Button()
        Me.PrpLok = New System.Windows.Forms.Button()
        Me.PrpOff = New System.Windows.Forms.Button()
        Me.PrpOnn = New System.Windows.Forms.Button()
        Me.PrpCol = New System.Windows.Forms.Button()
        Me.PrpThw = New System.Windows.Forms.Button()
        Me.PrpFrz = New System.Windows.Forms.Button()
        Me.RecFrm = New System.Windows.Forms.GroupBox()
        Me.RecSrt = New System.Windows.Forms.Button()
        Me.RecFnd = New System.Windows.Forms.Button()
        Me.RecAdd = New System.Windows.Forms.Button()
        Me.CmdFrm = New System.Windows.Forms.GroupBox()
        Me.GrdClr = New System.Windows.Forms.Button()
        Me.FilSav = New System.Windows.Forms.Button()
        Me.FilLod = New System.Windows.Forms.Button()
        Me.CreSel = New System.Windows.Forms.Button()
        Me.GrpFrm = New System.Windows.Forms.GroupBox()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.LayNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LayOnn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.LayFrz = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.LayLok = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.LayCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LayLtp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LayLwt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LayTrn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LayPlt = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.LayDes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LayGrp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TooStr = New System.Windows.Forms.ToolStrip()
        Me.PopGrp = New System.Windows.Forms.ToolStripComboBox()
        Me.SetGrp = New System.Windows.Forms.ToolStripButton()
        Me.TogMnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ColOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColFrz = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColLok = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColCol = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColLtp = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColLwt = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColTrn = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColPlt = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColDes = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColGrp = New System.Windows.Forms.ToolStripMenuItem()
        Me.LayLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.RgtPan.SuspendLayout()
        Me.PrpFrm.SuspendLayout()
        Me.RecFrm.SuspendLayout()
        Me.CmdFrm.SuspendLayout()
        Me.GrpFrm.SuspendLayout()
        Me.TooStr.SuspendLayout()
        Me.TogMnu.SuspendLayout()
        Me.SuspendLayout()
        '
        'LayLyo
        '
        Me.LayLyo.ColumnCount = 2
        Me.LayLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LayLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 146.0!))
        Me.LayLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.LayLyo.Controls.Add(Me.RgtPan, 1, 0)
        Me.LayLyo.Controls.Add(Me.GrpFrm, 0, 0)
        Me.LayLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayLyo.Location = New System.Drawing.Point(3, 0)
        Me.LayLyo.Name = "LayLyo"
        Me.LayLyo.RowCount = 2
        Me.LayLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LayLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.LayLyo.Size = New System.Drawing.Size(859, 464)
        Me.LayLyo.TabIndex = 0
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.BtnLyo.ColumnCount = 3
        Me.LayLyo.SetColumnSpan(Me.BtnLyo, 2)
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(272, 431)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(314, 30)
        Me.BtnLyo.TabIndex = 8
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(211, 3)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(100, 27)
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
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(98, 27)
        Me.Cancel.TabIndex = 1
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(98, 27)
        Me.Accept.TabIndex = 0
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'RgtPan
        '
        Me.RgtPan.Controls.Add(Me.PrpFrm)
        Me.RgtPan.Controls.Add(Me.RecFrm)
        Me.RgtPan.Controls.Add(Me.CmdFrm)
        Me.RgtPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RgtPan.Location = New System.Drawing.Point(713, 0)
        Me.RgtPan.Margin = New System.Windows.Forms.Padding(0)
        Me.RgtPan.Name = "RgtPan"
        Me.RgtPan.Size = New System.Drawing.Size(146, 428)
        Me.RgtPan.TabIndex = 9
        '
        'PrpFrm
        '
        Me.PrpFrm.Controls.Add(Me.PrpTrn)
        Me.PrpFrm.Controls.Add(Me.PrpNop)
        Me.PrpFrm.Controls.Add(Me.PrpPlt)
        Me.PrpFrm.Controls.Add(Me.PrpLwt)
        Me.PrpFrm.Controls.Add(Me.PrpLtp)
        Me.PrpFrm.Controls.Add(Me.PrpUnl)
        Me.PrpFrm.Controls.Add(Me.PrpLok)
        Me.PrpFrm.Controls.Add(Me.PrpOff)
        Me.PrpFrm.Controls.Add(Me.PrpOnn)
        Me.PrpFrm.Controls.Add(Me.PrpCol)
        Me.PrpFrm.Controls.Add(Me.PrpThw)
        Me.PrpFrm.Controls.Add(Me.PrpFrz)
        Me.PrpFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrpFrm.Location = New System.Drawing.Point(3, 179)
        Me.PrpFrm.Name = "PrpFrm"
        Me.PrpFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.PrpFrm.Size = New System.Drawing.Size(139, 245)
        Me.PrpFrm.TabIndex = 2
        Me.PrpFrm.TabStop = False
        Me.PrpFrm.Text = "Properties"
        '
        'PrpTrn
        '
        Me.PrpTrn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrpTrn.Location = New System.Drawing.Point(9, 181)
        Me.PrpTrn.Margin = New System.Windows.Forms.Padding(0)
        Me.PrpTrn.Name = "PrpTrn"
        Me.PrpTrn.Size = New System.Drawing.Size(120, 27)
        Me.PrpTrn.TabIndex = 13
        Me.PrpTrn.Text = "Transparency ..."
        Me.PrpTrn.UseVisualStyleBackColor = True
        '
        'PrpNop
        '
        Me.PrpNop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrpNop.Location = New System.Drawing.Point(69, 208)
        Me.PrpNop.Margin = New System.Windows.Forms.Padding(0)
        Me.PrpNop.Name = "PrpNop"
        Me.PrpNop.Size = New System.Drawing.Size(60, 27)
        Me.PrpNop.TabIndex = 12
        Me.PrpNop.Text = "NoPlot"
        Me.PrpNop.UseVisualStyleBackColor = True
        '
        'PrpPlt
        '
        Me.PrpPlt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrpPlt.Location = New System.Drawing.Point(9, 208)
        Me.PrpPlt.Margin = New System.Windows.Forms.Padding(0)
        Me.PrpPlt.Name = "PrpPlt"
        Me.PrpPlt.Size = New System.Drawing.Size(60, 27)
        Me.PrpPlt.TabIndex = 11
        Me.PrpPlt.Text = "Plot"
        Me.PrpPlt.UseVisualStyleBackColor = True
        '
        'PrpLwt
        '
        Me.PrpLwt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrpLwt.Location = New System.Drawing.Point(9, 154)
        Me.PrpLwt.Margin = New System.Windows.Forms.Padding(0)
        Me.PrpLwt.Name = "PrpLwt"
        Me.PrpLwt.Size = New System.Drawing.Size(120, 27)
        Me.PrpLwt.TabIndex = 10
        Me.PrpLwt.Text = "Lineweight ..."
        Me.PrpLwt.UseVisualStyleBackColor = True
        '
        'PrpLtp
        '
        Me.PrpLtp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrpLtp.Location = New System.Drawing.Point(9, 127)
        Me.PrpLtp.Margin = New System.Windows.Forms.Padding(0)
        Me.PrpLtp.Name = "PrpLtp"
        Me.PrpLtp.Size = New System.Drawing.Size(120, 27)
        Me.PrpLtp.TabIndex = 9
        Me.PrpLtp.Text = "Linetype ..."
        Me.PrpLtp.UseVisualStyleBackColor = True
        '
        'PrpUnl
        '
        Me.PrpUnl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrpUnl.Location = New System.Drawing.Point(69, 73)
        Me.PrpUnl.Margin = New System.Windows.Forms.Padding(0)
        Me.PrpUnl.Name = "PrpUnl"
        Me.PrpUnl.Size = New System.Drawing.Size(60, 27)
        Me.PrpUnl.TabIndex = 7
        Me.PrpUnl.Text = "Unlock"
        Me.PrpUnl.UseVisualStyleBackColor = True
        '
        'PrpLok
        '
        Me.PrpLok.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrpLok.Location = New System.Drawing.Point(9, 73)
        Me.PrpLok.Margin = New System.Windows.Forms.Padding(0)
        Me.PrpLok.Name = "PrpLok"
        Me.PrpLok.Size = New System.Drawing.Size(60, 27)
        Me.PrpLok.TabIndex = 6
        Me.PrpLok.Text = "Lock"
        Me.PrpLok.UseVisualStyleBackColor = True
        '
        'PrpOff
        '
        Me.PrpOff.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrpOff.Location = New System.Drawing.Point(69, 19)
        Me.PrpOff.Margin = New System.Windows.Forms.Padding(0)
        Me.PrpOff.Name = "PrpOff"
        Me.PrpOff.Size = New System.Drawing.Size(60, 27)
        Me.PrpOff.TabIndex = 5
        Me.PrpOff.Text = "Off"
        Me.PrpOff.UseVisualStyleBackColor = True
        '
        'PrpOnn
        '
        Me.PrpOnn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrpOnn.Location = New System.Drawing.Point(9, 19)
        Me.PrpOnn.Margin = New System.Windows.Forms.Padding(0)
        Me.PrpOnn.Name = "PrpOnn"
        Me.PrpOnn.Size = New System.Drawing.Size(60, 27)
        Me.PrpOnn.TabIndex = 4
        Me.PrpOnn.Text = "On"
        Me.PrpOnn.UseVisualStyleBackColor = True
        '
        'PrpCol
        '
        Me.PrpCol.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrpCol.Location = New System.Drawing.Point(9, 100)
        Me.PrpCol.Margin = New System.Windows.Forms.Padding(0)
        Me.PrpCol.Name = "PrpCol"
        Me.PrpCol.Size = New System.Drawing.Size(120, 27)
        Me.PrpCol.TabIndex = 3
        Me.PrpCol.Text = "Color ..."
        Me.PrpCol.UseVisualStyleBackColor = True
        '
        'PrpThw
        '
        Me.PrpThw.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrpThw.Location = New System.Drawing.Point(69, 46)
        Me.PrpThw.Margin = New System.Windows.Forms.Padding(0)
        Me.PrpThw.Name = "PrpThw"
        Me.PrpThw.Size = New System.Drawing.Size(60, 27)
        Me.PrpThw.TabIndex = 2
        Me.PrpThw.Text = "Thaw"
        Me.PrpThw.UseVisualStyleBackColor = True
        '
        'PrpFrz
        '
        Me.PrpFrz.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrpFrz.Location = New System.Drawing.Point(9, 46)
        Me.PrpFrz.Margin = New System.Windows.Forms.Padding(0)
        Me.PrpFrz.Name = "PrpFrz"
        Me.PrpFrz.Size = New System.Drawing.Size(60, 27)
        Me.PrpFrz.TabIndex = 1
        Me.PrpFrz.Text = "Freeze"
        Me.PrpFrz.UseVisualStyleBackColor = True
        '
        'RecFrm
        '
        Me.RecFrm.Controls.Add(Me.RecSrt)
        Me.RecFrm.Controls.Add(Me.RecFnd)
        Me.RecFrm.Controls.Add(Me.RecAdd)
        Me.RecFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RecFrm.Location = New System.Drawing.Point(3, 92)
        Me.RecFrm.Name = "RecFrm"
        Me.RecFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.RecFrm.Size = New System.Drawing.Size(139, 81)
        Me.RecFrm.TabIndex = 1
        Me.RecFrm.TabStop = False
        Me.RecFrm.Text = "Record"
        '
        'RecSrt
        '
        Me.RecSrt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RecSrt.Location = New System.Drawing.Point(69, 19)
        Me.RecSrt.Margin = New System.Windows.Forms.Padding(0)
        Me.RecSrt.Name = "RecSrt"
        Me.RecSrt.Size = New System.Drawing.Size(60, 27)
        Me.RecSrt.TabIndex = 5
        Me.RecSrt.Text = "Sort"
        Me.RecSrt.UseVisualStyleBackColor = True
        '
        'RecFnd
        '
        Me.RecFnd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RecFnd.Location = New System.Drawing.Point(9, 19)
        Me.RecFnd.Margin = New System.Windows.Forms.Padding(0)
        Me.RecFnd.Name = "RecFnd"
        Me.RecFnd.Size = New System.Drawing.Size(60, 27)
        Me.RecFnd.TabIndex = 4
        Me.RecFnd.Text = "Find"
        Me.RecFnd.UseVisualStyleBackColor = True
        '
        'RecAdd
        '
        Me.RecAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RecAdd.Location = New System.Drawing.Point(9, 46)
        Me.RecAdd.Margin = New System.Windows.Forms.Padding(0)
        Me.RecAdd.Name = "RecAdd"
        Me.RecAdd.Size = New System.Drawing.Size(120, 27)
        Me.RecAdd.TabIndex = 3
        Me.RecAdd.Text = "Add From Drawing"
        Me.RecAdd.UseVisualStyleBackColor = True
        '
        'CmdFrm
        '
        Me.CmdFrm.Controls.Add(Me.GrdClr)
        Me.CmdFrm.Controls.Add(Me.FilSav)
        Me.CmdFrm.Controls.Add(Me.FilLod)
        Me.CmdFrm.Controls.Add(Me.CreSel)
        Me.CmdFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdFrm.Location = New System.Drawing.Point(3, 3)
        Me.CmdFrm.Name = "CmdFrm"
        Me.CmdFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.CmdFrm.Size = New System.Drawing.Size(139, 83)
        Me.CmdFrm.TabIndex = 0
        Me.CmdFrm.TabStop = False
        Me.CmdFrm.Text = "Commands"
        '
        'GrdClr
        '
        Me.GrdClr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GrdClr.Location = New System.Drawing.Point(69, 19)
        Me.GrdClr.Margin = New System.Windows.Forms.Padding(0)
        Me.GrdClr.Name = "GrdClr"
        Me.GrdClr.Size = New System.Drawing.Size(60, 27)
        Me.GrdClr.TabIndex = 4
        Me.GrdClr.Text = "Clear"
        Me.GrdClr.UseVisualStyleBackColor = True
        '
        'FilSav
        '
        Me.FilSav.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FilSav.Location = New System.Drawing.Point(69, 46)
        Me.FilSav.Margin = New System.Windows.Forms.Padding(0)
        Me.FilSav.Name = "FilSav"
        Me.FilSav.Size = New System.Drawing.Size(60, 27)
        Me.FilSav.TabIndex = 2
        Me.FilSav.Text = "Save"
        Me.FilSav.UseVisualStyleBackColor = True
        '
        'FilLod
        '
        Me.FilLod.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FilLod.Location = New System.Drawing.Point(9, 46)
        Me.FilLod.Margin = New System.Windows.Forms.Padding(0)
        Me.FilLod.Name = "FilLod"
        Me.FilLod.Size = New System.Drawing.Size(60, 27)
        Me.FilLod.TabIndex = 1
        Me.FilLod.Text = "Open"
        Me.FilLod.UseVisualStyleBackColor = True
        '
        'CreSel
        '
        Me.CreSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CreSel.Location = New System.Drawing.Point(9, 19)
        Me.CreSel.Margin = New System.Windows.Forms.Padding(0)
        Me.CreSel.Name = "CreSel"
        Me.CreSel.Size = New System.Drawing.Size(60, 27)
        Me.CreSel.TabIndex = 0
        Me.CreSel.Text = "Create"
        Me.CreSel.UseVisualStyleBackColor = True
        '
        'GrpFrm
        '
        Me.GrpFrm.Controls.Add(Me.PrcGrd)
        Me.GrpFrm.Controls.Add(Me.TooStr)
        Me.GrpFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GrpFrm.Location = New System.Drawing.Point(3, 3)
        Me.GrpFrm.Name = "GrpFrm"
        Me.GrpFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.GrpFrm.Size = New System.Drawing.Size(707, 422)
        Me.GrpFrm.TabIndex = 10
        Me.GrpFrm.TabStop = False
        Me.GrpFrm.Text = "Layer Group (*)"
        '
        'PrcGrd
        '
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
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LayNam, Me.LayOnn, Me.LayFrz, Me.LayLok, Me.LayCol, Me.LayLtp, Me.LayLwt, Me.LayTrn, Me.LayPlt, Me.LayDes, Me.LayGrp})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(6, 45)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersWidth = 25
        Me.PrcGrd.RowTemplate.Height = 21
        Me.PrcGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrcGrd.Size = New System.Drawing.Size(695, 371)
        Me.PrcGrd.TabIndex = 2
        '
        'LayNam
        '
        Me.LayNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.LayNam.HeaderText = "Name"
        Me.LayNam.Name = "LayNam"
        Me.LayNam.Width = 59
        '
        'LayOnn
        '
        Me.LayOnn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.LayOnn.HeaderText = "On"
        Me.LayOnn.Name = "LayOnn"
        Me.LayOnn.Width = 27
        '
        'LayFrz
        '
        Me.LayFrz.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.LayFrz.HeaderText = "Freeze"
        Me.LayFrz.Name = "LayFrz"
        Me.LayFrz.Width = 46
        '
        'LayLok
        '
        Me.LayLok.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.LayLok.HeaderText = "Lock"
        Me.LayLok.Name = "LayLok"
        Me.LayLok.Width = 34
        '
        'LayCol
        '
        Me.LayCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.LayCol.HeaderText = "Color"
        Me.LayCol.Name = "LayCol"
        Me.LayCol.Width = 57
        '
        'LayLtp
        '
        Me.LayLtp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.LayLtp.HeaderText = "Linetype"
        Me.LayLtp.Name = "LayLtp"
        Me.LayLtp.Width = 73
        '
        'LayLwt
        '
        Me.LayLwt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.LayLwt.HeaderText = "Lineweight"
        Me.LayLwt.Name = "LayLwt"
        Me.LayLwt.Width = 83
        '
        'LayTrn
        '
        Me.LayTrn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.LayTrn.HeaderText = "Trans"
        Me.LayTrn.Name = "LayTrn"
        Me.LayTrn.Width = 59
        '
        'LayPlt
        '
        Me.LayPlt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.LayPlt.HeaderText = "Plot"
        Me.LayPlt.Name = "LayPlt"
        Me.LayPlt.Width = 31
        '
        'LayDes
        '
        Me.LayDes.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.LayDes.HeaderText = "Description"
        Me.LayDes.Name = "LayDes"
        '
        'LayGrp
        '
        Me.LayGrp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.LayGrp.HeaderText = "Group"
        Me.LayGrp.Name = "LayGrp"
        Me.LayGrp.Width = 61
        '
        'TooStr
        '
        Me.TooStr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopGrp, Me.SetGrp})
        Me.TooStr.Location = New System.Drawing.Point(6, 19)
        Me.TooStr.Name = "TooStr"
        Me.TooStr.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.TooStr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TooStr.Size = New System.Drawing.Size(695, 26)
        Me.TooStr.TabIndex = 3
        Me.TooStr.Text = "ToolStrip1"
        '
        'PopGrp
        '
        Me.PopGrp.AutoSize = False
        Me.PopGrp.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.PopGrp.Name = "PopGrp"
        Me.PopGrp.Size = New System.Drawing.Size(255, 23)
        '
        'SetGrp
        '
        Me.SetGrp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SetGrp.Image = CType(resources.GetObject("SetGrp.Image"), System.Drawing.Image)
        Me.SetGrp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SetGrp.ImageTransparentColor = System.Drawing.Color.White
        Me.SetGrp.Name = "SetGrp"
        Me.SetGrp.Size = New System.Drawing.Size(23, 20)
        Me.SetGrp.Text = "Filter Results"
        '
        'TogMnu
        '
        Me.TogMnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ColOff, Me.ColFrz, Me.ColLok, Me.ColCol, Me.ColLtp, Me.ColLwt, Me.ColTrn, Me.ColPlt, Me.ColDes, Me.ColGrp})
        Me.TogMnu.Name = "TogMnu"
        Me.TogMnu.Size = New System.Drawing.Size(146, 224)
        '
        'ColOff
        '
        Me.ColOff.Checked = True
        Me.ColOff.CheckOnClick = True
        Me.ColOff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ColOff.Name = "ColOff"
        Me.ColOff.Size = New System.Drawing.Size(145, 22)
        Me.ColOff.Text = "On/Off"
        '
        'ColFrz
        '
        Me.ColFrz.Checked = True
        Me.ColFrz.CheckOnClick = True
        Me.ColFrz.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ColFrz.Name = "ColFrz"
        Me.ColFrz.Size = New System.Drawing.Size(145, 22)
        Me.ColFrz.Text = "Freeze/Thaw"
        '
        'ColLok
        '
        Me.ColLok.Checked = True
        Me.ColLok.CheckOnClick = True
        Me.ColLok.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ColLok.Name = "ColLok"
        Me.ColLok.Size = New System.Drawing.Size(145, 22)
        Me.ColLok.Text = "Lock/Unlock"
        '
        'ColCol
        '
        Me.ColCol.Checked = True
        Me.ColCol.CheckOnClick = True
        Me.ColCol.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ColCol.Name = "ColCol"
        Me.ColCol.Size = New System.Drawing.Size(145, 22)
        Me.ColCol.Text = "Color"
        '
        'ColLtp
        '
        Me.ColLtp.Checked = True
        Me.ColLtp.CheckOnClick = True
        Me.ColLtp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ColLtp.Name = "ColLtp"
        Me.ColLtp.Size = New System.Drawing.Size(145, 22)
        Me.ColLtp.Text = "Linetype"
        '
        'ColLwt
        '
        Me.ColLwt.Checked = True
        Me.ColLwt.CheckOnClick = True
        Me.ColLwt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ColLwt.Name = "ColLwt"
        Me.ColLwt.Size = New System.Drawing.Size(145, 22)
        Me.ColLwt.Text = "Lineweight"
        '
        'ColTrn
        '
        Me.ColTrn.Checked = True
        Me.ColTrn.CheckOnClick = True
        Me.ColTrn.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ColTrn.Name = "ColTrn"
        Me.ColTrn.Size = New System.Drawing.Size(145, 22)
        Me.ColTrn.Text = "Transparency"
        '
        'ColPlt
        '
        Me.ColPlt.Checked = True
        Me.ColPlt.CheckOnClick = True
        Me.ColPlt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ColPlt.Name = "ColPlt"
        Me.ColPlt.Size = New System.Drawing.Size(145, 22)
        Me.ColPlt.Text = "Plot"
        '
        'ColDes
        '
        Me.ColDes.Checked = True
        Me.ColDes.CheckOnClick = True
        Me.ColDes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ColDes.Name = "ColDes"
        Me.ColDes.Size = New System.Drawing.Size(145, 22)
        Me.ColDes.Text = "Description"
        '
        'ColGrp
        '
        Me.ColGrp.Checked = True
        Me.ColGrp.CheckOnClick = True
        Me.ColGrp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ColGrp.Name = "ColGrp"
        Me.ColGrp.Size = New System.Drawing.Size(145, 22)
        Me.ColGrp.Text = "Group"
        '
        'LayLibrarian
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(865, 467)
        Me.Controls.Add(Me.LayLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(475, 495)
        Me.Name = "LayLibrarian"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Layer Librarian"
        Me.LayLyo.ResumeLayout(False)
        Me.BtnLyo.ResumeLayout(False)
        Me.RgtPan.ResumeLayout(False)
        Me.PrpFrm.ResumeLayout(False)
        Me.RecFrm.ResumeLayout(False)
        Me.CmdFrm.ResumeLayout(False)
        Me.GrpFrm.ResumeLayout(False)
        Me.GrpFrm.PerformLayout()
        Me.TooStr.ResumeLayout(False)
        Me.TooStr.PerformLayout()
        Me.TogMnu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LayLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents RgtPan As System.Windows.Forms.Panel
    Friend WithEvents CmdFrm As System.Windows.Forms.GroupBox
    Friend WithEvents FilLod As System.Windows.Forms.Button
    Friend WithEvents CreSel As System.Windows.Forms.Button
    Friend WithEvents GrpFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrpFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrpUnl As System.Windows.Forms.Button
    Friend WithEvents PrpLok As System.Windows.Forms.Button
    Friend WithEvents PrpOff As System.Windows.Forms.Button
    Friend WithEvents PrpOnn As System.Windows.Forms.Button
    Friend WithEvents PrpCol As System.Windows.Forms.Button
    Friend WithEvents PrpThw As System.Windows.Forms.Button
    Friend WithEvents PrpFrz As System.Windows.Forms.Button
    Friend WithEvents RecFrm As System.Windows.Forms.GroupBox
    Friend WithEvents RecSrt As System.Windows.Forms.Button
    Friend WithEvents RecFnd As System.Windows.Forms.Button
    Friend WithEvents RecAdd As System.Windows.Forms.Button
    Friend WithEvents FilSav As System.Windows.Forms.Button
    Friend WithEvents PrpNop As System.Windows.Forms.Button
    Friend WithEvents PrpPlt As System.Windows.Forms.Button
    Friend WithEvents PrpLwt As System.Windows.Forms.Button
    Friend WithEvents PrpLtp As System.Windows.Forms.Button
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TooStr As System.Windows.Forms.ToolStrip
    Friend WithEvents PopGrp As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents SetGrp As System.Windows.Forms.ToolStripButton
    Friend WithEvents GrdClr As System.Windows.Forms.Button
    Friend WithEvents TogMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ColOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColFrz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColLok As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColCol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColLtp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColLwt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColPlt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColDes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColGrp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColTrn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrpTrn As System.Windows.Forms.Button
    Friend WithEvents LayNam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LayOnn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents LayFrz As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents LayLok As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents LayCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LayLtp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LayLwt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LayTrn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LayPlt As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents LayDes As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LayGrp As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

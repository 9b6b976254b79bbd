<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InqDwgStatus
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InqDwgStatus))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SplCon = New System.Windows.Forms.SplitContainer()
        Me.LyoFrm = New System.Windows.Forms.GroupBox()
        Me.ExcPan = New System.Windows.Forms.Panel()
        Me.LyoLst = New System.Windows.Forms.ListBox()
        Me.ResFrm = New System.Windows.Forms.GroupBox()
        Me.ResLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ResBar = New System.Windows.Forms.ToolStrip()
        Me.IncSym = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.ResSav = New System.Windows.Forms.ToolStripButton()
        Me.ResPrt = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.ResCpy = New System.Windows.Forms.ToolStripButton()
        Me.ResTbl = New System.Windows.Forms.ToolStripButton()
        Me.ResExl = New System.Windows.Forms.ToolStripButton()
        Me.ResWrd = New System.Windows.Forms.ToolStripButton()
        Me.SepThr = New System.Windows.Forms.ToolStripSeparator()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.ObjCnt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ObjTyp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SplCon.Panel1.SuspendLayout()
        Me.SplCon.Panel2.SuspendLayout()
        Me.SplCon.SuspendLayout()
        Me.LyoFrm.SuspendLayout()
        Me.ExcPan.SuspendLayout()
        Me.ResFrm.SuspendLayout()
        Me.ResLyo.SuspendLayout()
        Me.ResBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplCon
        '
        Me.SplCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplCon.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplCon.Location = New System.Drawing.Point(6, 6)
        Me.SplCon.Name = "SplCon"
        '
        'SplCon.Panel1
        '
        Me.SplCon.Panel1.Controls.Add(Me.LyoFrm)
        '
        'SplCon.Panel2
        '
        Me.SplCon.Panel2.Controls.Add(Me.ResFrm)
        Me.SplCon.Size = New System.Drawing.Size(378, 375)
        Me.SplCon.SplitterDistance = 160
        Me.SplCon.TabIndex = 1
        '
        'LyoFrm
        '
        Me.LyoFrm.Controls.Add(Me.ExcPan)
        Me.LyoFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LyoFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LyoFrm.Location = New System.Drawing.Point(0, 0)
        Me.LyoFrm.Name = "LyoFrm"
        Me.LyoFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.LyoFrm.Size = New System.Drawing.Size(160, 375)
        Me.LyoFrm.TabIndex = 7
        Me.LyoFrm.TabStop = False
        Me.LyoFrm.Text = "Layouts"
        '
        'ExcPan
        '
        Me.ExcPan.BackColor = System.Drawing.SystemColors.Window
        Me.ExcPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ExcPan.Controls.Add(Me.LyoLst)
        Me.ExcPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExcPan.Location = New System.Drawing.Point(6, 19)
        Me.ExcPan.Name = "ExcPan"
        Me.ExcPan.Size = New System.Drawing.Size(148, 350)
        Me.ExcPan.TabIndex = 6
        '
        'LyoLst
        '
        Me.LyoLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LyoLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LyoLst.FormattingEnabled = True
        Me.LyoLst.Location = New System.Drawing.Point(0, 0)
        Me.LyoLst.Name = "LyoLst"
        Me.LyoLst.Size = New System.Drawing.Size(144, 346)
        Me.LyoLst.Sorted = True
        Me.LyoLst.TabIndex = 0
        '
        'ResFrm
        '
        Me.ResFrm.Controls.Add(Me.ResLyo)
        Me.ResFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ResFrm.Location = New System.Drawing.Point(0, 0)
        Me.ResFrm.Name = "ResFrm"
        Me.ResFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.ResFrm.Size = New System.Drawing.Size(214, 375)
        Me.ResFrm.TabIndex = 8
        Me.ResFrm.TabStop = False
        Me.ResFrm.Text = "Results"
        '
        'ResLyo
        '
        Me.ResLyo.ColumnCount = 2
        Me.ResLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ResLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ResLyo.Controls.Add(Me.ResBar, 1, 0)
        Me.ResLyo.Controls.Add(Me.PrcGrd, 0, 0)
        Me.ResLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResLyo.Location = New System.Drawing.Point(6, 19)
        Me.ResLyo.Name = "ResLyo"
        Me.ResLyo.RowCount = 1
        Me.ResLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ResLyo.Size = New System.Drawing.Size(202, 350)
        Me.ResLyo.TabIndex = 6
        '
        'ResBar
        '
        Me.ResBar.Dock = System.Windows.Forms.DockStyle.None
        Me.ResBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ResBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IncSym, Me.SepOne, Me.ResSav, Me.ResPrt, Me.SepTwo, Me.ResCpy, Me.ResTbl, Me.ResExl, Me.ResWrd, Me.SepThr, Me.ShoHlp})
        Me.ResBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ResBar.Location = New System.Drawing.Point(178, 0)
        Me.ResBar.Name = "ResBar"
        Me.ResBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ResBar.Size = New System.Drawing.Size(24, 204)
        Me.ResBar.TabIndex = 5
        '
        'IncSym
        '
        Me.IncSym.CheckOnClick = True
        Me.IncSym.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IncSym.Image = CType(resources.GetObject("IncSym.Image"), System.Drawing.Image)
        Me.IncSym.ImageTransparentColor = System.Drawing.Color.White
        Me.IncSym.Name = "IncSym"
        Me.IncSym.Size = New System.Drawing.Size(22, 20)
        Me.IncSym.Text = "Include Symbol Tables"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(22, 6)
        '
        'ResSav
        '
        Me.ResSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ResSav.Image = CType(resources.GetObject("ResSav.Image"), System.Drawing.Image)
        Me.ResSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ResSav.ImageTransparentColor = System.Drawing.Color.White
        Me.ResSav.Name = "ResSav"
        Me.ResSav.Size = New System.Drawing.Size(22, 20)
        Me.ResSav.Text = "Save"
        '
        'ResPrt
        '
        Me.ResPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ResPrt.Image = CType(resources.GetObject("ResPrt.Image"), System.Drawing.Image)
        Me.ResPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ResPrt.ImageTransparentColor = System.Drawing.Color.White
        Me.ResPrt.Name = "ResPrt"
        Me.ResPrt.Size = New System.Drawing.Size(22, 20)
        Me.ResPrt.Text = "Print"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(22, 6)
        '
        'ResCpy
        '
        Me.ResCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ResCpy.Image = CType(resources.GetObject("ResCpy.Image"), System.Drawing.Image)
        Me.ResCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.ResCpy.Name = "ResCpy"
        Me.ResCpy.Size = New System.Drawing.Size(22, 20)
        Me.ResCpy.Text = "Copy to Clipboard"
        '
        'ResTbl
        '
        Me.ResTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ResTbl.Image = CType(resources.GetObject("ResTbl.Image"), System.Drawing.Image)
        Me.ResTbl.ImageTransparentColor = System.Drawing.Color.White
        Me.ResTbl.Name = "ResTbl"
        Me.ResTbl.Size = New System.Drawing.Size(22, 20)
        Me.ResTbl.Text = "Send to AutoCAD"
        '
        'ResExl
        '
        Me.ResExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ResExl.Image = CType(resources.GetObject("ResExl.Image"), System.Drawing.Image)
        Me.ResExl.ImageTransparentColor = System.Drawing.Color.White
        Me.ResExl.Name = "ResExl"
        Me.ResExl.Size = New System.Drawing.Size(22, 20)
        Me.ResExl.Text = "Send to Excel"
        '
        'ResWrd
        '
        Me.ResWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ResWrd.Image = CType(resources.GetObject("ResWrd.Image"), System.Drawing.Image)
        Me.ResWrd.ImageTransparentColor = System.Drawing.Color.White
        Me.ResWrd.Name = "ResWrd"
        Me.ResWrd.Size = New System.Drawing.Size(22, 20)
        Me.ResWrd.Text = "Send to Word"
        '
        'SepThr
        '
        Me.SepThr.Name = "SepThr"
        Me.SepThr.Size = New System.Drawing.Size(22, 6)
        '
        'ShoHlp
        '
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = CType(resources.GetObject("ShoHlp.Image"), System.Drawing.Image)
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.White
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(22, 20)
        Me.ShoHlp.Text = "Help"
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.AllowUserToResizeRows = False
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
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ObjCnt, Me.ObjTyp})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle5
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(3, 3)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.RowTemplate.Height = 20
        Me.PrcGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrcGrd.Size = New System.Drawing.Size(172, 344)
        Me.PrcGrd.TabIndex = 2
        '
        'ObjCnt
        '
        Me.ObjCnt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ObjCnt.DefaultCellStyle = DataGridViewCellStyle2
        Me.ObjCnt.HeaderText = "Count"
        Me.ObjCnt.Name = "ObjCnt"
        Me.ObjCnt.Width = 61
        '
        'ObjTyp
        '
        Me.ObjTyp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ObjTyp.DefaultCellStyle = DataGridViewCellStyle4
        Me.ObjTyp.HeaderText = "Type"
        Me.ObjTyp.Name = "ObjTyp"
        Me.ObjTyp.Width = 56
        '
        'InqDwgStatus
        '
        Me.ClientSize = New System.Drawing.Size(390, 387)
        Me.Controls.Add(Me.SplCon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 200)
        Me.Name = "InqDwgStatus"
        Me.Padding = New System.Windows.Forms.Padding(6)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Drawing Status"
        Me.SplCon.Panel1.ResumeLayout(False)
        Me.SplCon.Panel2.ResumeLayout(False)
        Me.SplCon.ResumeLayout(False)
        Me.LyoFrm.ResumeLayout(False)
        Me.ExcPan.ResumeLayout(False)
        Me.ResFrm.ResumeLayout(False)
        Me.ResLyo.ResumeLayout(False)
        Me.ResLyo.PerformLayout()
        Me.ResBar.ResumeLayout(False)
        Me.ResBar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplCon As System.Windows.Forms.SplitContainer
    Friend WithEvents LyoFrm As System.Windows.Forms.GroupBox
    Friend WithEvents ExcPan As System.Windows.Forms.Panel
    Friend WithEvents ResFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents LyoLst As System.Windows.Forms.ListBox
    Friend WithEvents ResBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ResSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents ResPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ResCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents ResTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents ResExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents ResWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ResLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ObjCnt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ObjTyp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IncSym As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
End Class

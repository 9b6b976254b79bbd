<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LyoViewPortLayVis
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LyoViewPortLayVis))
        Me.BlkBar = New System.Windows.Forms.ToolStrip()
        Me.LyoSel = New System.Windows.Forms.ToolStripButton()
        Me.LyoClr = New System.Windows.Forms.ToolStripButton()
        Me.LyoFrm = New System.Windows.Forms.GroupBox()
        Me.LyoLst = New System.Windows.Forms.ListBox()
        Me.LayFrm = New System.Windows.Forms.GroupBox()
        Me.LayLst = New System.Windows.Forms.ListBox()
        Me.TagBar = New System.Windows.Forms.ToolStrip()
        Me.LaySel = New System.Windows.Forms.ToolStripButton()
        Me.LayClr = New System.Windows.Forms.ToolStripButton()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LayFrz = New System.Windows.Forms.Button()
        Me.LayThw = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.BlkBar.SuspendLayout()
        Me.LyoFrm.SuspendLayout()
        Me.LayFrm.SuspendLayout()
        Me.TagBar.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'BlkBar
        '
        Me.BlkBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.BlkBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LyoSel, Me.LyoClr})
        Me.BlkBar.Location = New System.Drawing.Point(9, 16)
        Me.BlkBar.Name = "BlkBar"
        Me.BlkBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.BlkBar.Size = New System.Drawing.Size(148, 25)
        Me.BlkBar.TabIndex = 9
        Me.BlkBar.Text = "ToolStrip1"
        '
        'LyoSel
        '
        Me.LyoSel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LyoSel.Image = CType(resources.GetObject("LyoSel.Image"), System.Drawing.Image)
        Me.LyoSel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.LyoSel.ImageTransparentColor = System.Drawing.Color.White
        Me.LyoSel.Name = "LyoSel"
        Me.LyoSel.Size = New System.Drawing.Size(23, 22)
        Me.LyoSel.Text = "Select All"
        '
        'LyoClr
        '
        Me.LyoClr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LyoClr.Image = CType(resources.GetObject("LyoClr.Image"), System.Drawing.Image)
        Me.LyoClr.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.LyoClr.ImageTransparentColor = System.Drawing.Color.White
        Me.LyoClr.Name = "LyoClr"
        Me.LyoClr.Size = New System.Drawing.Size(23, 22)
        Me.LyoClr.Text = "Clear All"
        '
        'LyoFrm
        '
        Me.LyoFrm.BackColor = System.Drawing.SystemColors.Control
        Me.LyoFrm.Controls.Add(Me.LyoLst)
        Me.LyoFrm.Controls.Add(Me.BlkBar)
        Me.LyoFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LyoFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LyoFrm.Location = New System.Drawing.Point(3, 3)
        Me.LyoFrm.Name = "LyoFrm"
        Me.LyoFrm.Padding = New System.Windows.Forms.Padding(9, 3, 9, 6)
        Me.LyoFrm.Size = New System.Drawing.Size(166, 380)
        Me.LyoFrm.TabIndex = 0
        Me.LyoFrm.TabStop = False
        Me.LyoFrm.Text = "Layouts"
        '
        'LyoLst
        '
        Me.LyoLst.BackColor = System.Drawing.SystemColors.Window
        Me.LyoLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LyoLst.Location = New System.Drawing.Point(9, 41)
        Me.LyoLst.Name = "LyoLst"
        Me.LyoLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.LyoLst.Size = New System.Drawing.Size(148, 333)
        Me.LyoLst.Sorted = True
        Me.LyoLst.TabIndex = 0
        '
        'LayFrm
        '
        Me.LayFrm.BackColor = System.Drawing.SystemColors.Control
        Me.LayFrm.Controls.Add(Me.LayLst)
        Me.LayFrm.Controls.Add(Me.TagBar)
        Me.LayFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LayFrm.Location = New System.Drawing.Point(175, 3)
        Me.LayFrm.Name = "LayFrm"
        Me.LayFrm.Padding = New System.Windows.Forms.Padding(9, 3, 9, 6)
        Me.LayFrm.Size = New System.Drawing.Size(166, 380)
        Me.LayFrm.TabIndex = 1
        Me.LayFrm.TabStop = False
        Me.LayFrm.Text = "Layers"
        '
        'LayLst
        '
        Me.LayLst.BackColor = System.Drawing.SystemColors.Window
        Me.LayLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayLst.Location = New System.Drawing.Point(9, 41)
        Me.LayLst.Name = "LayLst"
        Me.LayLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.LayLst.Size = New System.Drawing.Size(148, 333)
        Me.LayLst.Sorted = True
        Me.LayLst.TabIndex = 0
        '
        'TagBar
        '
        Me.TagBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TagBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LaySel, Me.LayClr})
        Me.TagBar.Location = New System.Drawing.Point(9, 16)
        Me.TagBar.Name = "TagBar"
        Me.TagBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TagBar.Size = New System.Drawing.Size(148, 25)
        Me.TagBar.TabIndex = 12
        Me.TagBar.Text = "ToolStrip2"
        '
        'LaySel
        '
        Me.LaySel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LaySel.Image = CType(resources.GetObject("LaySel.Image"), System.Drawing.Image)
        Me.LaySel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.LaySel.ImageTransparentColor = System.Drawing.Color.White
        Me.LaySel.Name = "LaySel"
        Me.LaySel.Size = New System.Drawing.Size(23, 22)
        Me.LaySel.Text = "Select All"
        '
        'LayClr
        '
        Me.LayClr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LayClr.Image = CType(resources.GetObject("LayClr.Image"), System.Drawing.Image)
        Me.LayClr.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.LayClr.ImageTransparentColor = System.Drawing.Color.White
        Me.LayClr.Name = "LayClr"
        Me.LayClr.Size = New System.Drawing.Size(23, 22)
        Me.LayClr.Text = "Clear All"
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.LyoFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.LayFrm, 1, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(344, 424)
        Me.FrmLyo.TabIndex = 25
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.BtnLyo.ColumnCount = 3
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.LayFrz, 0, 0)
        Me.BtnLyo.Controls.Add(Me.LayThw, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(13, 389)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(317, 32)
        Me.BtnLyo.TabIndex = 25
        '
        'LayFrz
        '
        Me.LayFrz.BackColor = System.Drawing.SystemColors.Control
        Me.LayFrz.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayFrz.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LayFrz.Location = New System.Drawing.Point(3, 3)
        Me.LayFrz.Name = "LayFrz"
        Me.LayFrz.Size = New System.Drawing.Size(99, 26)
        Me.LayFrz.TabIndex = 2
        Me.LayFrz.Text = "Freeze"
        Me.LayFrz.UseVisualStyleBackColor = True
        '
        'LayThw
        '
        Me.LayThw.BackColor = System.Drawing.SystemColors.Control
        Me.LayThw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayThw.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LayThw.Location = New System.Drawing.Point(108, 3)
        Me.LayThw.Name = "LayThw"
        Me.LayThw.Size = New System.Drawing.Size(99, 26)
        Me.LayThw.TabIndex = 3
        Me.LayThw.Text = "Thaw"
        Me.LayThw.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(213, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(101, 26)
        Me.ShoHlp.TabIndex = 4
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'LyoViewPortLayVis
        '
        Me.ClientSize = New System.Drawing.Size(350, 430)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(215, 265)
        Me.Name = "LyoViewPortLayVis"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Layout Layer Visibility"
        Me.BlkBar.ResumeLayout(False)
        Me.BlkBar.PerformLayout()
        Me.LyoFrm.ResumeLayout(False)
        Me.LyoFrm.PerformLayout()
        Me.LayFrm.ResumeLayout(False)
        Me.LayFrm.PerformLayout()
        Me.TagBar.ResumeLayout(False)
        Me.TagBar.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BlkBar As System.Windows.Forms.ToolStrip
    Friend WithEvents LyoSel As System.Windows.Forms.ToolStripButton
    Friend WithEvents LyoClr As System.Windows.Forms.ToolStripButton
    Public WithEvents LyoFrm As System.Windows.Forms.GroupBox
    Public WithEvents LyoLst As System.Windows.Forms.ListBox
    Public WithEvents LayFrm As System.Windows.Forms.GroupBox
    Public WithEvents LayLst As System.Windows.Forms.ListBox
    Friend WithEvents TagBar As System.Windows.Forms.ToolStrip
    Friend WithEvents LaySel As System.Windows.Forms.ToolStripButton
    Friend WithEvents LayClr As System.Windows.Forms.ToolStripButton
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents LayFrz As System.Windows.Forms.Button
    Public WithEvents LayThw As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
End Class

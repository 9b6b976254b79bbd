<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InqColorsUsed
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InqColorsUsed))
        Me.ResFrm = New System.Windows.Forms.GroupBox()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me._Color = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Layers = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TooStr = New System.Windows.Forms.ToolStrip()
        Me.ClpCpy = New System.Windows.Forms.ToolStripButton()
        Me.FilSav = New System.Windows.Forms.ToolStripButton()
        Me.Print = New System.Windows.Forms.ToolStripButton()
        Me.DrwTbl = New System.Windows.Forms.ToolStripButton()
        Me.ExpExl = New System.Windows.Forms.ToolStripButton()
        Me.ExpWrd = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Help = New System.Windows.Forms.ToolStripButton()
        Me.ResFrm.SuspendLayout()
        Me.TooStr.SuspendLayout()
        Me.SuspendLayout()
        '
        'ResFrm
        '
        Me.ResFrm.Controls.Add(Me.PrcGrd)
        Me.ResFrm.Controls.Add(Me.TooStr)
        Me.ResFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ResFrm.Location = New System.Drawing.Point(6, 3)
        Me.ResFrm.Name = "ResFrm"
        Me.ResFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.ResFrm.Size = New System.Drawing.Size(528, 311)
        Me.ResFrm.TabIndex = 0
        Me.ResFrm.TabStop = False
        Me.ResFrm.Text = "Results"
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.AllowUserToResizeColumns = False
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
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._Color, Me._Layers})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.PrcGrd.Location = New System.Drawing.Point(6, 45)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.RowTemplate.Height = 18
        Me.PrcGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrcGrd.Size = New System.Drawing.Size(516, 260)
        Me.PrcGrd.TabIndex = 4
        '
        '_Color
        '
        Me._Color.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Color.HeaderText = "Color"
        Me._Color.Name = "_Color"
        Me._Color.Width = 57
        '
        '_Layers
        '
        Me._Layers.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me._Layers.HeaderText = "Layers Used"
        Me._Layers.Name = "_Layers"
        '
        'TooStr
        '
        Me.TooStr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClpCpy, Me.FilSav, Me.Print, Me.DrwTbl, Me.ExpExl, Me.ExpWrd, Me.ToolStripSeparator1, Me.Help})
        Me.TooStr.Location = New System.Drawing.Point(6, 19)
        Me.TooStr.Name = "TooStr"
        Me.TooStr.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.TooStr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TooStr.Size = New System.Drawing.Size(516, 26)
        Me.TooStr.TabIndex = 3
        Me.TooStr.Text = "ToolStrip1"
        '
        'ClpCpy
        '
        Me.ClpCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClpCpy.Image = CType(resources.GetObject("ClpCpy.Image"), System.Drawing.Image)
        Me.ClpCpy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ClpCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.ClpCpy.Name = "ClpCpy"
        Me.ClpCpy.Size = New System.Drawing.Size(23, 20)
        Me.ClpCpy.Text = "Copy to Clipboard"
        '
        'FilSav
        '
        Me.FilSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FilSav.Image = CType(resources.GetObject("FilSav.Image"), System.Drawing.Image)
        Me.FilSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FilSav.ImageTransparentColor = System.Drawing.Color.White
        Me.FilSav.Name = "FilSav"
        Me.FilSav.Size = New System.Drawing.Size(23, 20)
        Me.FilSav.Text = "Save"
        '
        'Print
        '
        Me.Print.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Print.Image = CType(resources.GetObject("Print.Image"), System.Drawing.Image)
        Me.Print.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Print.ImageTransparentColor = System.Drawing.Color.White
        Me.Print.Name = "Print"
        Me.Print.Size = New System.Drawing.Size(23, 20)
        Me.Print.Text = "Print"
        '
        'DrwTbl
        '
        Me.DrwTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DrwTbl.Image = CType(resources.GetObject("DrwTbl.Image"), System.Drawing.Image)
        Me.DrwTbl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DrwTbl.ImageTransparentColor = System.Drawing.Color.White
        Me.DrwTbl.Name = "DrwTbl"
        Me.DrwTbl.Size = New System.Drawing.Size(23, 20)
        Me.DrwTbl.Text = "Place as Table"
        '
        'ExpExl
        '
        Me.ExpExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExpExl.Image = CType(resources.GetObject("ExpExl.Image"), System.Drawing.Image)
        Me.ExpExl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ExpExl.ImageTransparentColor = System.Drawing.Color.White
        Me.ExpExl.Name = "ExpExl"
        Me.ExpExl.Size = New System.Drawing.Size(23, 20)
        Me.ExpExl.Text = "Export To Excel"
        '
        'ExpWrd
        '
        Me.ExpWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExpWrd.Image = CType(resources.GetObject("ExpWrd.Image"), System.Drawing.Image)
        Me.ExpWrd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ExpWrd.ImageTransparentColor = System.Drawing.Color.White
        Me.ExpWrd.Name = "ExpWrd"
        Me.ExpWrd.Size = New System.Drawing.Size(23, 20)
        Me.ExpWrd.Text = "Export to Word"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 23)
        '
        'Help
        '
        Me.Help.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Help.Image = CType(resources.GetObject("Help.Image"), System.Drawing.Image)
        Me.Help.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Help.ImageTransparentColor = System.Drawing.Color.White
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(23, 20)
        Me.Help.Text = "Help"
        '
        'InqColorsUsed
        '
        Me.ClientSize = New System.Drawing.Size(540, 320)
        Me.Controls.Add(Me.ResFrm)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(200, 200)
        Me.Name = "InqColorsUsed"
        Me.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Colors Used"
        Me.ResFrm.ResumeLayout(False)
        Me.ResFrm.PerformLayout()
        Me.TooStr.ResumeLayout(False)
        Me.TooStr.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ResFrm As GroupBox
    Friend WithEvents TooStr As ToolStrip
    Friend WithEvents FilSav As ToolStripButton
    Friend WithEvents Print As ToolStripButton
    Friend WithEvents ExpExl As ToolStripButton
    Friend WithEvents ExpWrd As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents Help As ToolStripButton
    Friend WithEvents PrcGrd As DataGridView
    Friend WithEvents ClpCpy As ToolStripButton
    Friend WithEvents DrwTbl As ToolStripButton
    Friend WithEvents _Color As DataGridViewTextBoxColumn
    Friend WithEvents _Layers As DataGridViewTextBoxColumn
End Class

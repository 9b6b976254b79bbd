<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ObjUnErase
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ObjUnErase))
        Me.ResGrd = New System.Windows.Forms.DataGridView()
        Me._Restore = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me._Handle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Type = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Layout = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Layer = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Color = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Bounds = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TopBar = New System.Windows.Forms.ToolStrip()
        Me.ObjScn = New System.Windows.Forms.ToolStripButton()
        Me.ObjUne = New System.Windows.Forms.ToolStripButton()
        Me.SelAll = New System.Windows.Forms.ToolStripButton()
        Me.ClrAll = New System.Windows.Forms.ToolStripButton()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ResLay = New System.Windows.Forms.ToolStripTextBox()
        Me.TopBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'ResGrd
        '
        Me.ResGrd.AllowUserToAddRows = False
        Me.ResGrd.AllowUserToDeleteRows = False
        Me.ResGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ResGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.ResGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ResGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._Restore, Me._Handle, Me._Type, Me._Layout, Me._Layer, Me._Color, Me._Bounds})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ResGrd.DefaultCellStyle = DataGridViewCellStyle4
        Me.ResGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResGrd.Location = New System.Drawing.Point(3, 25)
        Me.ResGrd.Name = "ResGrd"
        Me.ResGrd.RowHeadersVisible = False
        Me.ResGrd.RowTemplate.Height = 18
        Me.ResGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ResGrd.Size = New System.Drawing.Size(600, 431)
        Me.ResGrd.TabIndex = 2
        '
        '_Restore
        '
        Me._Restore.HeaderText = "*"
        Me._Restore.Name = "_Restore"
        Me._Restore.Width = 25
        '
        '_Handle
        '
        Me._Handle.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Handle.HeaderText = "Handle"
        Me._Handle.Name = "_Handle"
        Me._Handle.ReadOnly = True
        Me._Handle.Width = 66
        '
        '_Type
        '
        Me._Type.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Type.HeaderText = "Type"
        Me._Type.Name = "_Type"
        Me._Type.ReadOnly = True
        Me._Type.Width = 56
        '
        '_Layout
        '
        Me._Layout.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Layout.HeaderText = "Layout"
        Me._Layout.Name = "_Layout"
        Me._Layout.ReadOnly = True
        Me._Layout.Width = 64
        '
        '_Layer
        '
        Me._Layer.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Layer.HeaderText = "Layer"
        Me._Layer.Name = "_Layer"
        Me._Layer.ReadOnly = True
        Me._Layer.Width = 58
        '
        '_Color
        '
        Me._Color.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Color.HeaderText = "Color"
        Me._Color.Name = "_Color"
        Me._Color.ReadOnly = True
        Me._Color.Width = 56
        '
        '_Bounds
        '
        Me._Bounds.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me._Bounds.HeaderText = "Bounds"
        Me._Bounds.Name = "_Bounds"
        Me._Bounds.ReadOnly = True
        '
        'TopBar
        '
        Me.TopBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TopBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ObjScn, Me.ObjUne, Me.SelAll, Me.ClrAll, Me.ShoHlp, Me.ToolStripSeparator1, Me.ToolStripLabel1, Me.ResLay})
        Me.TopBar.Location = New System.Drawing.Point(3, 0)
        Me.TopBar.Name = "TopBar"
        Me.TopBar.Padding = New System.Windows.Forms.Padding(0)
        Me.TopBar.Size = New System.Drawing.Size(600, 25)
        Me.TopBar.TabIndex = 3
        Me.TopBar.Text = "ToolStrip1"
        '
        'ObjScn
        '
        Me.ObjScn.Image = CType(resources.GetObject("ObjScn.Image"), System.Drawing.Image)
        Me.ObjScn.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ObjScn.ImageTransparentColor = System.Drawing.Color.White
        Me.ObjScn.Name = "ObjScn"
        Me.ObjScn.Size = New System.Drawing.Size(50, 22)
        Me.ObjScn.Text = "Scan"
        Me.ObjScn.ToolTipText = "Scan Drawing Objects"
        '
        'ObjUne
        '
        Me.ObjUne.Image = CType(resources.GetObject("ObjUne.Image"), System.Drawing.Image)
        Me.ObjUne.ImageTransparentColor = System.Drawing.Color.White
        Me.ObjUne.Name = "ObjUne"
        Me.ObjUne.Size = New System.Drawing.Size(67, 22)
        Me.ObjUne.Text = "UnErase"
        '
        'SelAll
        '
        Me.SelAll.Image = CType(resources.GetObject("SelAll.Image"), System.Drawing.Image)
        Me.SelAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SelAll.ImageTransparentColor = System.Drawing.Color.White
        Me.SelAll.Name = "SelAll"
        Me.SelAll.Size = New System.Drawing.Size(70, 22)
        Me.SelAll.Text = "Select All"
        Me.SelAll.ToolTipText = "Select All Records"
        '
        'ClrAll
        '
        Me.ClrAll.Image = CType(resources.GetObject("ClrAll.Image"), System.Drawing.Image)
        Me.ClrAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ClrAll.ImageTransparentColor = System.Drawing.Color.White
        Me.ClrAll.Name = "ClrAll"
        Me.ClrAll.Size = New System.Drawing.Size(66, 22)
        Me.ClrAll.Text = "Clear All"
        Me.ClrAll.ToolTipText = "Clear All Records"
        '
        'ShoHlp
        '
        Me.ShoHlp.Image = CType(resources.GetObject("ShoHlp.Image"), System.Drawing.Image)
        Me.ShoHlp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.White
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(48, 22)
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.ToolTipText = "Display Help"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(64, 22)
        Me.ToolStripLabel1.Text = "Restore To:"
        '
        'ResLay
        '
        Me.ResLay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ResLay.Name = "ResLay"
        Me.ResLay.Size = New System.Drawing.Size(100, 25)
        Me.ResLay.Text = "<ObjectLayer>"
        '
        'ObjUnErase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(606, 459)
        Me.Controls.Add(Me.ResGrd)
        Me.Controls.Add(Me.TopBar)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UnErase"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Object UnErase"
        Me.TopBar.ResumeLayout(False)
        Me.TopBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ResGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TopBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ObjScn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ObjUne As System.Windows.Forms.ToolStripButton
    Friend WithEvents SelAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ClrAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ResLay As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents _Restore As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents _Handle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Type As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Layout As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Layer As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Color As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Bounds As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
End Class

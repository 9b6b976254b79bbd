<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InqDotNet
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InqDotNet))
    Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Me.TopBar = New System.Windows.Forms.ToolStrip()
    Me.TbrSav = New System.Windows.Forms.ToolStripButton()
    Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
    Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
    Me.TbrExl = New System.Windows.Forms.ToolStripButton()
    Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
    Me.DisGrd = New System.Windows.Forms.DataGridView()
    Me._AsmNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me._AsmVer = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me._AsmLoc = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Cancel = New System.Windows.Forms.Button()
    Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.Help = New System.Windows.Forms.Button()
    Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.TopBar.SuspendLayout()
    Me.BtnLyo.SuspendLayout()
    Me.FrmLyo.SuspendLayout()
    Me.SuspendLayout()
    '
    'TopBar
    '
    Me.TopBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.TopBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrSav, Me.TbrPrt, Me.TbrTbl, Me.TbrExl, Me.TbrWrd})
    Me.TopBar.Location = New System.Drawing.Point(0, 0)
    Me.TopBar.Name = "TopBar"
    Me.TopBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
    Me.TopBar.Size = New System.Drawing.Size(679, 25)
    Me.TopBar.TabIndex = 3
    Me.TopBar.Text = "ToolStrip1"
    '
    'TbrSav
    '
    Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrSav.Image = CType(resources.GetObject("TbrSav.Image"), System.Drawing.Image)
    Me.TbrSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.TbrSav.ImageTransparentColor = System.Drawing.Color.White
    Me.TbrSav.Name = "TbrSav"
    Me.TbrSav.Size = New System.Drawing.Size(23, 22)
    Me.TbrSav.Text = "Save to File ..."
    '
    'TbrPrt
    '
    Me.TbrPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrPrt.Image = CType(resources.GetObject("TbrPrt.Image"), System.Drawing.Image)
    Me.TbrPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.TbrPrt.ImageTransparentColor = System.Drawing.Color.White
    Me.TbrPrt.Name = "TbrPrt"
    Me.TbrPrt.Size = New System.Drawing.Size(23, 22)
    Me.TbrPrt.Text = "Print"
    '
    'TbrTbl
    '
    Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrTbl.Image = CType(resources.GetObject("TbrTbl.Image"), System.Drawing.Image)
    Me.TbrTbl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.White
    Me.TbrTbl.Name = "TbrTbl"
    Me.TbrTbl.Size = New System.Drawing.Size(23, 22)
    Me.TbrTbl.Text = "Create AutoCAD Table"
    '
    'TbrExl
    '
    Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrExl.Image = CType(resources.GetObject("TbrExl.Image"), System.Drawing.Image)
    Me.TbrExl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.TbrExl.ImageTransparentColor = System.Drawing.Color.White
    Me.TbrExl.Name = "TbrExl"
    Me.TbrExl.Size = New System.Drawing.Size(23, 22)
    Me.TbrExl.Text = "Export to Excel"
    '
    'TbrWrd
    '
    Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrWrd.Image = CType(resources.GetObject("TbrWrd.Image"), System.Drawing.Image)
    Me.TbrWrd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.White
    Me.TbrWrd.Name = "TbrWrd"
    Me.TbrWrd.Size = New System.Drawing.Size(23, 22)
    Me.TbrWrd.Text = "Send to Word"
    '
    'DisGrd
    '
    Me.DisGrd.AllowUserToAddRows = False
    Me.DisGrd.AllowUserToDeleteRows = False
    Me.DisGrd.AllowUserToResizeRows = False
    Me.DisGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.DisGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
    Me.DisGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.DisGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._AsmNam, Me._AsmVer, Me._AsmLoc})
    DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
    DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
    DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
    Me.DisGrd.DefaultCellStyle = DataGridViewCellStyle2
    Me.DisGrd.Dock = System.Windows.Forms.DockStyle.Fill
    Me.DisGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
    Me.DisGrd.Location = New System.Drawing.Point(3, 3)
    Me.DisGrd.Name = "DisGrd"
    Me.DisGrd.RowHeadersVisible = False
    Me.DisGrd.RowTemplate.Height = 20
    Me.DisGrd.Size = New System.Drawing.Size(673, 424)
    Me.DisGrd.TabIndex = 1
    '
    '_AsmNam
    '
    Me._AsmNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    Me._AsmNam.DefaultCellStyle = DataGridViewCellStyle3
    Me._AsmNam.HeaderText = "Name"
    Me._AsmNam.Name = "_AsmNam"
    Me._AsmNam.Width = 59
    '
    '_AsmVer
    '
    Me._AsmVer.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me._AsmVer.DefaultCellStyle = DataGridViewCellStyle4
    Me._AsmVer.HeaderText = "Version"
    Me._AsmVer.Name = "_AsmVer"
    Me._AsmVer.Width = 67
    '
    '_AsmLoc
    '
    Me._AsmLoc.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    Me._AsmLoc.DefaultCellStyle = DataGridViewCellStyle5
    Me._AsmLoc.HeaderText = "Location"
    Me._AsmLoc.Name = "_AsmLoc"
    '
    'Cancel
    '
    Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.Cancel.Location = New System.Drawing.Point(3, 3)
    Me.Cancel.Name = "Cancel"
    Me.Cancel.Size = New System.Drawing.Size(94, 26)
    Me.Cancel.TabIndex = 1
    Me.Cancel.Text = "Exit"
    Me.Cancel.UseVisualStyleBackColor = True
    '
    'BtnLyo
    '
    Me.BtnLyo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
    Me.BtnLyo.ColumnCount = 2
    Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.BtnLyo.Controls.Add(Me.Cancel, 0, 0)
    Me.BtnLyo.Controls.Add(Me.Help, 1, 0)
    Me.BtnLyo.Location = New System.Drawing.Point(239, 433)
    Me.BtnLyo.Name = "BtnLyo"
    Me.BtnLyo.RowCount = 1
    Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.BtnLyo.Size = New System.Drawing.Size(201, 32)
    Me.BtnLyo.TabIndex = 3
    '
    'Help
    '
    Me.Help.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Help.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.Help.Location = New System.Drawing.Point(103, 3)
    Me.Help.Name = "Help"
    Me.Help.Size = New System.Drawing.Size(95, 26)
    Me.Help.TabIndex = 2
    Me.Help.Text = "Help"
    Me.Help.UseVisualStyleBackColor = True
    '
    'FrmLyo
    '
    Me.FrmLyo.ColumnCount = 1
    Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
    Me.FrmLyo.Controls.Add(Me.DisGrd, 0, 0)
    Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.FrmLyo.Location = New System.Drawing.Point(0, 25)
    Me.FrmLyo.Name = "FrmLyo"
    Me.FrmLyo.RowCount = 2
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
    Me.FrmLyo.Size = New System.Drawing.Size(679, 468)
    Me.FrmLyo.TabIndex = 4
    '
    'InqDotNet
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.Cancel
    Me.ClientSize = New System.Drawing.Size(679, 493)
    Me.Controls.Add(Me.FrmLyo)
    Me.Controls.Add(Me.TopBar)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "InqDotNet"
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "ToolPac Loaded .NET Assemblies"
    Me.TopBar.ResumeLayout(False)
    Me.TopBar.PerformLayout()
    Me.BtnLyo.ResumeLayout(False)
    Me.FrmLyo.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

  Friend WithEvents TopBar As System.Windows.Forms.ToolStrip
  Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
  Friend WithEvents TbrPrt As System.Windows.Forms.ToolStripButton
  Friend WithEvents TbrTbl As System.Windows.Forms.ToolStripButton
  Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
  Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
  Friend WithEvents DisGrd As System.Windows.Forms.DataGridView
  Friend WithEvents Cancel As System.Windows.Forms.Button
  Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents Help As System.Windows.Forms.Button
  Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents _AsmNam As DataGridViewTextBoxColumn
  Friend WithEvents _AsmVer As DataGridViewTextBoxColumn
  Friend WithEvents _AsmLoc As DataGridViewTextBoxColumn
End Class

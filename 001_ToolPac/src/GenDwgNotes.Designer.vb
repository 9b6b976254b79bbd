<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GenDwgNotes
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
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GenDwgNotes))
    Me.PrcGrd = New System.Windows.Forms.DataGridView()
    Me.DatCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.TimCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.IniCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.NotCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
    Me.TbrExl = New System.Windows.Forms.ToolStripButton()
    Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
    Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
    Me.Accept = New System.Windows.Forms.Button()
    Me.Cancel = New System.Windows.Forms.Button()
    Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.ShoHlp = New System.Windows.Forms.Button()
    Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
    Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
    Me.TbrCut = New System.Windows.Forms.ToolStripButton()
    Me.TopBar = New System.Windows.Forms.ToolStrip()
    Me.TbrPst = New System.Windows.Forms.ToolStripButton()
    Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
    Me.RowAdd = New System.Windows.Forms.ToolStripButton()
    Me.RowIns = New System.Windows.Forms.ToolStripButton()
    Me.RowDel = New System.Windows.Forms.ToolStripButton()
    Me.BtnLyo.SuspendLayout()
    Me.FrmLyo.SuspendLayout()
    Me.TopBar.SuspendLayout()
    Me.SuspendLayout()
    '
    'PrcGrd
    '
    Me.PrcGrd.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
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
    Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DatCol, Me.TimCol, Me.IniCol, Me.NotCol})
    DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
    DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
    DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
    DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle2
    Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PrcGrd.Location = New System.Drawing.Point(3, 3)
    Me.PrcGrd.Name = "PrcGrd"
    Me.PrcGrd.RowHeadersWidth = 24
    Me.PrcGrd.RowTemplate.Height = 20
    Me.PrcGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    Me.PrcGrd.Size = New System.Drawing.Size(559, 226)
    Me.PrcGrd.TabIndex = 1
    '
    'DatCol
    '
    Me.DatCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.DatCol.HeaderText = "Date"
    Me.DatCol.Name = "DatCol"
    Me.DatCol.Width = 55
    '
    'TimCol
    '
    Me.TimCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.TimCol.HeaderText = "Time"
    Me.TimCol.Name = "TimCol"
    Me.TimCol.Width = 54
    '
    'IniCol
    '
    Me.IniCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.IniCol.HeaderText = "Initials"
    Me.IniCol.Name = "IniCol"
    Me.IniCol.Width = 63
    '
    'NotCol
    '
    Me.NotCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    Me.NotCol.HeaderText = "Note"
    Me.NotCol.Name = "NotCol"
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
    'Accept
    '
    Me.Accept.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.Accept.Location = New System.Drawing.Point(3, 3)
    Me.Accept.Name = "Accept"
    Me.Accept.Size = New System.Drawing.Size(95, 26)
    Me.Accept.TabIndex = 0
    Me.Accept.Text = "OK"
    Me.Accept.UseVisualStyleBackColor = True
    '
    'Cancel
    '
    Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.Cancel.Location = New System.Drawing.Point(104, 3)
    Me.Cancel.Name = "Cancel"
    Me.Cancel.Size = New System.Drawing.Size(95, 26)
    Me.Cancel.TabIndex = 1
    Me.Cancel.Text = "Cancel"
    Me.Cancel.UseVisualStyleBackColor = True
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
    Me.BtnLyo.Location = New System.Drawing.Point(130, 235)
    Me.BtnLyo.Name = "BtnLyo"
    Me.BtnLyo.RowCount = 1
    Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.BtnLyo.Size = New System.Drawing.Size(304, 32)
    Me.BtnLyo.TabIndex = 3
    '
    'ShoHlp
    '
    Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.ShoHlp.Location = New System.Drawing.Point(205, 3)
    Me.ShoHlp.Name = "ShoHlp"
    Me.ShoHlp.Size = New System.Drawing.Size(96, 26)
    Me.ShoHlp.TabIndex = 2
    Me.ShoHlp.Text = "Help"
    Me.ShoHlp.UseVisualStyleBackColor = True
    '
    'FrmLyo
    '
    Me.FrmLyo.ColumnCount = 1
    Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
    Me.FrmLyo.Controls.Add(Me.PrcGrd, 0, 0)
    Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.FrmLyo.Location = New System.Drawing.Point(0, 25)
    Me.FrmLyo.Name = "FrmLyo"
    Me.FrmLyo.RowCount = 2
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
    Me.FrmLyo.Size = New System.Drawing.Size(565, 270)
    Me.FrmLyo.TabIndex = 4
    '
    'SepTwo
    '
    Me.SepTwo.Name = "SepTwo"
    Me.SepTwo.Size = New System.Drawing.Size(6, 25)
    '
    'TbrCpy
    '
    Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrCpy.Image = CType(resources.GetObject("TbrCpy.Image"), System.Drawing.Image)
    Me.TbrCpy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.White
    Me.TbrCpy.Name = "TbrCpy"
    Me.TbrCpy.Size = New System.Drawing.Size(23, 22)
    Me.TbrCpy.Text = "Copy"
    '
    'TbrCut
    '
    Me.TbrCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrCut.Image = CType(resources.GetObject("TbrCut.Image"), System.Drawing.Image)
    Me.TbrCut.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.TbrCut.ImageTransparentColor = System.Drawing.Color.White
    Me.TbrCut.Name = "TbrCut"
    Me.TbrCut.Size = New System.Drawing.Size(23, 22)
    Me.TbrCut.Text = "Cut"
    '
    'TopBar
    '
    Me.TopBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.TopBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrCut, Me.TbrCpy, Me.TbrPst, Me.SepOne, Me.RowAdd, Me.RowIns, Me.RowDel, Me.SepTwo, Me.TbrPrt, Me.TbrTbl, Me.TbrExl, Me.TbrWrd})
    Me.TopBar.Location = New System.Drawing.Point(0, 0)
    Me.TopBar.Name = "TopBar"
    Me.TopBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
    Me.TopBar.Size = New System.Drawing.Size(565, 25)
    Me.TopBar.TabIndex = 3
    Me.TopBar.Text = "ToolStrip1"
    '
    'TbrPst
    '
    Me.TbrPst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TbrPst.Image = CType(resources.GetObject("TbrPst.Image"), System.Drawing.Image)
    Me.TbrPst.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.TbrPst.ImageTransparentColor = System.Drawing.Color.White
    Me.TbrPst.Name = "TbrPst"
    Me.TbrPst.Size = New System.Drawing.Size(23, 22)
    Me.TbrPst.Text = "Paste"
    '
    'SepOne
    '
    Me.SepOne.Name = "SepOne"
    Me.SepOne.Size = New System.Drawing.Size(6, 25)
    '
    'RowAdd
    '
    Me.RowAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.RowAdd.Image = CType(resources.GetObject("RowAdd.Image"), System.Drawing.Image)
    Me.RowAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.RowAdd.ImageTransparentColor = System.Drawing.Color.White
    Me.RowAdd.Name = "RowAdd"
    Me.RowAdd.Size = New System.Drawing.Size(23, 22)
    Me.RowAdd.Text = "Add Row"
    '
    'RowIns
    '
    Me.RowIns.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.RowIns.Image = CType(resources.GetObject("RowIns.Image"), System.Drawing.Image)
    Me.RowIns.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.RowIns.ImageTransparentColor = System.Drawing.Color.White
    Me.RowIns.Name = "RowIns"
    Me.RowIns.Size = New System.Drawing.Size(23, 22)
    Me.RowIns.Text = "Insert Row"
    '
    'RowDel
    '
    Me.RowDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.RowDel.Image = CType(resources.GetObject("RowDel.Image"), System.Drawing.Image)
    Me.RowDel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.RowDel.ImageTransparentColor = System.Drawing.Color.White
    Me.RowDel.Name = "RowDel"
    Me.RowDel.Size = New System.Drawing.Size(23, 22)
    Me.RowDel.Text = "Delete Row"
    '
    'GenDwgNotes
    '
    Me.AcceptButton = Me.Accept
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.Cancel
    Me.ClientSize = New System.Drawing.Size(565, 295)
    Me.Controls.Add(Me.FrmLyo)
    Me.Controls.Add(Me.TopBar)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.MinimumSize = New System.Drawing.Size(400, 200)
    Me.Name = "GenDwgNotes"
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "ToolPac Drawing Notes"
    Me.BtnLyo.ResumeLayout(False)
    Me.FrmLyo.ResumeLayout(False)
    Me.TopBar.ResumeLayout(False)
    Me.TopBar.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
  Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
  Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
  Friend WithEvents TbrTbl As System.Windows.Forms.ToolStripButton
  Friend WithEvents TbrPrt As System.Windows.Forms.ToolStripButton
  Friend WithEvents Accept As System.Windows.Forms.Button
  Friend WithEvents Cancel As System.Windows.Forms.Button
  Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents ShoHlp As System.Windows.Forms.Button
  Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
  Friend WithEvents TbrCut As System.Windows.Forms.ToolStripButton
  Friend WithEvents TopBar As System.Windows.Forms.ToolStrip
  Friend WithEvents TbrPst As System.Windows.Forms.ToolStripButton
  Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents RowAdd As System.Windows.Forms.ToolStripButton
  Friend WithEvents RowIns As System.Windows.Forms.ToolStripButton
  Friend WithEvents RowDel As System.Windows.Forms.ToolStripButton
  Friend WithEvents DatCol As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents TimCol As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents IniCol As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents NotCol As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XrefDetach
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(XrefDetach))
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.PrcGrd = New System.Windows.Forms.DataGridView
        Me.PrcFil = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PrcFol = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Accept = New System.Windows.Forms.Button
        Me.Cancel = New System.Windows.Forms.Button
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel
        Me.ShoHlp = New System.Windows.Forms.Button
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.SplCon = New System.Windows.Forms.SplitContainer
        Me.PrcFrm = New System.Windows.Forms.GroupBox
        Me.PrcBar = New System.Windows.Forms.ToolStrip
        Me.PrcNew = New System.Windows.Forms.ToolStripButton
        Me.PrcAdd = New System.Windows.Forms.ToolStripButton
        Me.DetFrm = New System.Windows.Forms.GroupBox
        Me.DetLyo = New System.Windows.Forms.TableLayoutPanel
        Me.DetGrd = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DetAll = New System.Windows.Forms.RadioButton
        Me.DetBar = New System.Windows.Forms.ToolStrip
        Me.DetNew = New System.Windows.Forms.ToolStripButton
        Me.DetAdd = New System.Windows.Forms.ToolStripButton
        Me.DetSel = New System.Windows.Forms.RadioButton
        Me.BtnLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SplCon.Panel1.SuspendLayout()
        Me.SplCon.Panel2.SuspendLayout()
        Me.SplCon.SuspendLayout()
        Me.PrcFrm.SuspendLayout()
        Me.PrcBar.SuspendLayout()
        Me.DetFrm.SuspendLayout()
        Me.DetLyo.SuspendLayout()
        Me.DetBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.AllowUserToResizeRows = False
        Me.PrcGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.PrcGrd.ColumnHeadersHeight = 20
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PrcFil, Me.PrcFol})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle5
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(6, 41)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.RowTemplate.Height = 18
        Me.PrcGrd.Size = New System.Drawing.Size(439, 256)
        Me.PrcGrd.TabIndex = 1
        '
        'PrcFil
        '
        Me.PrcFil.HeaderText = "File"
        Me.PrcFil.Name = "PrcFil"
        '
        'PrcFol
        '
        Me.PrcFol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PrcFol.HeaderText = "Folder"
        Me.PrcFol.Name = "PrcFol"
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(82, 26)
        Me.Accept.TabIndex = 0
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(91, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(82, 26)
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
        Me.BtnLyo.Location = New System.Drawing.Point(95, 531)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(266, 32)
        Me.BtnLyo.TabIndex = 3
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(179, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(84, 26)
        Me.ShoHlp.TabIndex = 2
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.SplCon, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(457, 566)
        Me.FrmLyo.TabIndex = 4
        '
        'SplCon
        '
        Me.SplCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplCon.Location = New System.Drawing.Point(3, 3)
        Me.SplCon.Name = "SplCon"
        Me.SplCon.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplCon.Panel1
        '
        Me.SplCon.Panel1.Controls.Add(Me.PrcFrm)
        '
        'SplCon.Panel2
        '
        Me.SplCon.Panel2.Controls.Add(Me.DetFrm)
        Me.SplCon.Size = New System.Drawing.Size(451, 522)
        Me.SplCon.SplitterDistance = 303
        Me.SplCon.TabIndex = 5
        '
        'PrcFrm
        '
        Me.PrcFrm.Controls.Add(Me.PrcGrd)
        Me.PrcFrm.Controls.Add(Me.PrcBar)
        Me.PrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrcFrm.Location = New System.Drawing.Point(0, 0)
        Me.PrcFrm.Name = "PrcFrm"
        Me.PrcFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.PrcFrm.Size = New System.Drawing.Size(451, 303)
        Me.PrcFrm.TabIndex = 4
        Me.PrcFrm.TabStop = False
        Me.PrcFrm.Text = "Process Drawings"
        '
        'PrcBar
        '
        Me.PrcBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.PrcBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrcNew, Me.PrcAdd})
        Me.PrcBar.Location = New System.Drawing.Point(6, 16)
        Me.PrcBar.Name = "PrcBar"
        Me.PrcBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.PrcBar.Size = New System.Drawing.Size(439, 25)
        Me.PrcBar.TabIndex = 4
        Me.PrcBar.Text = "ToolStrip1"
        '
        'PrcNew
        '
        Me.PrcNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcNew.Image = CType(resources.GetObject("PrcNew.Image"), System.Drawing.Image)
        Me.PrcNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcNew.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcNew.Name = "PrcNew"
        Me.PrcNew.Size = New System.Drawing.Size(23, 22)
        Me.PrcNew.Text = "Clear List"
        '
        'PrcAdd
        '
        Me.PrcAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcAdd.Image = CType(resources.GetObject("PrcAdd.Image"), System.Drawing.Image)
        Me.PrcAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcAdd.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcAdd.Name = "PrcAdd"
        Me.PrcAdd.Size = New System.Drawing.Size(23, 22)
        Me.PrcAdd.Text = "Add Files"
        '
        'DetFrm
        '
        Me.DetFrm.Controls.Add(Me.DetLyo)
        Me.DetFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DetFrm.Location = New System.Drawing.Point(0, 0)
        Me.DetFrm.Name = "DetFrm"
        Me.DetFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.DetFrm.Size = New System.Drawing.Size(451, 215)
        Me.DetFrm.TabIndex = 5
        Me.DetFrm.TabStop = False
        Me.DetFrm.Text = "Detach Drawings"
        '
        'DetLyo
        '
        Me.DetLyo.ColumnCount = 2
        Me.DetLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DetLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DetLyo.Controls.Add(Me.DetGrd, 0, 3)
        Me.DetLyo.Controls.Add(Me.DetAll, 0, 0)
        Me.DetLyo.Controls.Add(Me.DetBar, 0, 2)
        Me.DetLyo.Controls.Add(Me.DetSel, 1, 0)
        Me.DetLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetLyo.Location = New System.Drawing.Point(6, 16)
        Me.DetLyo.Name = "DetLyo"
        Me.DetLyo.RowCount = 4
        Me.DetLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DetLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DetLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DetLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DetLyo.Size = New System.Drawing.Size(439, 193)
        Me.DetLyo.TabIndex = 5
        '
        'DetGrd
        '
        Me.DetGrd.AllowUserToAddRows = False
        Me.DetGrd.AllowUserToDeleteRows = False
        Me.DetGrd.AllowUserToResizeRows = False
        Me.DetGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DetGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DetGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.DetGrd.ColumnHeadersHeight = 20
        Me.DetGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2})
        Me.DetLyo.SetColumnSpan(Me.DetGrd, 2)
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DetGrd.DefaultCellStyle = DataGridViewCellStyle8
        Me.DetGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetGrd.Enabled = False
        Me.DetGrd.Location = New System.Drawing.Point(3, 52)
        Me.DetGrd.Name = "DetGrd"
        Me.DetGrd.RowHeadersVisible = False
        Me.DetGrd.RowTemplate.Height = 18
        Me.DetGrd.Size = New System.Drawing.Size(433, 138)
        Me.DetGrd.TabIndex = 1
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "File"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn2.HeaderText = "Folder"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        '
        'DetAll
        '
        Me.DetAll.AutoSize = True
        Me.DetAll.Checked = True
        Me.DetAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DetAll.Location = New System.Drawing.Point(3, 3)
        Me.DetAll.Name = "DetAll"
        Me.DetAll.Size = New System.Drawing.Size(42, 18)
        Me.DetAll.TabIndex = 0
        Me.DetAll.TabStop = True
        Me.DetAll.Text = "All"
        Me.DetAll.UseVisualStyleBackColor = True
        '
        'DetBar
        '
        Me.DetLyo.SetColumnSpan(Me.DetBar, 2)
        Me.DetBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetBar.Enabled = False
        Me.DetBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.DetBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DetNew, Me.DetAdd})
        Me.DetBar.Location = New System.Drawing.Point(0, 24)
        Me.DetBar.Name = "DetBar"
        Me.DetBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.DetBar.Size = New System.Drawing.Size(439, 25)
        Me.DetBar.TabIndex = 4
        Me.DetBar.Text = "ToolStrip1"
        '
        'DetNew
        '
        Me.DetNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DetNew.Image = CType(resources.GetObject("DetNew.Image"), System.Drawing.Image)
        Me.DetNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DetNew.ImageTransparentColor = System.Drawing.Color.White
        Me.DetNew.Name = "DetNew"
        Me.DetNew.Size = New System.Drawing.Size(23, 22)
        Me.DetNew.Text = "Clear List"
        '
        'DetAdd
        '
        Me.DetAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DetAdd.Image = CType(resources.GetObject("DetAdd.Image"), System.Drawing.Image)
        Me.DetAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DetAdd.ImageTransparentColor = System.Drawing.Color.White
        Me.DetAdd.Name = "DetAdd"
        Me.DetAdd.Size = New System.Drawing.Size(23, 22)
        Me.DetAdd.Text = "Add Files"
        '
        'DetSel
        '
        Me.DetSel.AutoSize = True
        Me.DetSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DetSel.Location = New System.Drawing.Point(51, 3)
        Me.DetSel.Name = "DetSel"
        Me.DetSel.Size = New System.Drawing.Size(73, 18)
        Me.DetSel.TabIndex = 1
        Me.DetSel.Text = "Selected"
        Me.DetSel.UseVisualStyleBackColor = True
        '
        'XrefDetach
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(463, 566)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 400)
        Me.Name = "XrefDetach"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Xref Detach"
        Me.BtnLyo.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.SplCon.Panel1.ResumeLayout(False)
        Me.SplCon.Panel2.ResumeLayout(False)
        Me.SplCon.ResumeLayout(False)
        Me.PrcFrm.ResumeLayout(False)
        Me.PrcFrm.PerformLayout()
        Me.PrcBar.ResumeLayout(False)
        Me.PrcBar.PerformLayout()
        Me.DetFrm.ResumeLayout(False)
        Me.DetLyo.ResumeLayout(False)
        Me.DetLyo.PerformLayout()
        Me.DetBar.ResumeLayout(False)
        Me.DetBar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrcFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrcBar As System.Windows.Forms.ToolStrip
    Friend WithEvents SplCon As System.Windows.Forms.SplitContainer
    Friend WithEvents PrcNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcFil As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrcFol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetFrm As System.Windows.Forms.GroupBox
    Friend WithEvents DetGrd As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DetBar As System.Windows.Forms.ToolStrip
    Friend WithEvents DetNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents DetAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents DetLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DetSel As System.Windows.Forms.RadioButton
    Friend WithEvents DetAll As System.Windows.Forms.RadioButton
End Class

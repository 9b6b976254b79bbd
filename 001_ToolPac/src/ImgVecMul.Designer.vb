<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImgVecMul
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
        Dim Resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImgVecMul))
        Me.ProBar = New System.Windows.Forms.ProgressBar()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ProLbl = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.FilNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Vectorization = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._DwgCreated = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TbrNew = New System.Windows.Forms.ToolStripButton()
        Me.PrcAdd = New System.Windows.Forms.ToolStripButton()
        Me.PrcClr = New System.Windows.Forms.ToolStripButton()
        Me.Frame6 = New System.Windows.Forms.GroupBox()
        Me.StatusLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.Help = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TopLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.TvsFil = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TvsSel = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout
        Me.ToolStrip1.SuspendLayout
        Me.Frame6.SuspendLayout
        Me.StatusLayout.SuspendLayout
        Me.FrmLyo.SuspendLayout
        Me.ButtonLayout.SuspendLayout
        Me.GroupBox1.SuspendLayout
        Me.TopLayout.SuspendLayout
        Me.SuspendLayout
        '
        'ProBar
        '
        Me.ProBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Left  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ProBar.Location = New System.Drawing.Point(54, 7)
        Me.ProBar.Name = "ProBar"
        Me.ProBar.Size = New System.Drawing.Size(290, 11)
        Me.ProBar.TabIndex = 12
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label2.AutoSize = true
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(350, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Complete"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProLbl
        '
        Me.ProLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ProLbl.AutoSize = true
        Me.ProLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ProLbl.Location = New System.Drawing.Point(27, 6)
        Me.ProLbl.Name = "ProLbl"
        Me.ProLbl.Size = New System.Drawing.Size(21, 13)
        Me.ProLbl.TabIndex = 11
        Me.ProLbl.Text = "0%"
        Me.ProLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.PrcGrd)
        Me.Frame1.Controls.Add(Me.ToolStrip1)
        Me.Frame1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Frame1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame1.Location = New System.Drawing.Point(3, 3)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.Frame1.Size = New System.Drawing.Size(419, 336)
        Me.Frame1.TabIndex = 39
        Me.Frame1.TabStop = false
        Me.Frame1.Text = "Process Files"
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowDrop = true
        Me.PrcGrd.AllowUserToAddRows = false
        Me.PrcGrd.AllowUserToDeleteRows = false
        Me.PrcGrd.AllowUserToResizeRows = false
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FilNam, Me._Vectorization, Me._DwgCreated})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle1
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.PrcGrd.Location = New System.Drawing.Point(6, 42)
        Me.PrcGrd.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.PrcGrd.MultiSelect = false
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.ReadOnly = true
        Me.PrcGrd.RowHeadersVisible = false
        Me.PrcGrd.RowHeadersWidth = 18
        Me.PrcGrd.RowTemplate.Height = 18
        Me.PrcGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrcGrd.Size = New System.Drawing.Size(407, 288)
        Me.PrcGrd.TabIndex = 4
        '
        'FilNam
        '
        Me.FilNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.FilNam.FillWeight = 199.2745!
        Me.FilNam.HeaderText = "File Name"
        Me.FilNam.Name = "FilNam"
        Me.FilNam.ReadOnly = true
        '
        '_Vectorization
        '
        Me._Vectorization.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Vectorization.FillWeight = 44.05062!
        Me._Vectorization.HeaderText = "Vectorization"
        Me._Vectorization.Name = "_Vectorization"
        Me._Vectorization.ReadOnly = true
        Me._Vectorization.Width = 93
        '
        '_DwgCreated
        '
        Me._DwgCreated.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._DwgCreated.FillWeight = 40.60914!
        Me._DwgCreated.HeaderText = "Dwg Creation"
        Me._DwgCreated.Name = "_DwgCreated"
        Me._DwgCreated.ReadOnly = true
        Me._DwgCreated.Width = 96
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrNew, Me.PrcAdd, Me.PrcClr})
        Me.ToolStrip1.Location = New System.Drawing.Point(6, 16)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(407, 26)
        Me.ToolStrip1.TabIndex = 5
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'TbrNew
        '
        Me.TbrNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrNew.Image = CType(Resources.GetObject("TbrNew.Image"),System.Drawing.Image)
        Me.TbrNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrNew.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrNew.Name = "TbrNew"
        Me.TbrNew.Size = New System.Drawing.Size(23, 20)
        Me.TbrNew.Text = "Clear List"
        '
        'PrcAdd
        '
        Me.PrcAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcAdd.Image = CType(Resources.GetObject("PrcAdd.Image"),System.Drawing.Image)
        Me.PrcAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcAdd.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcAdd.Name = "PrcAdd"
        Me.PrcAdd.Size = New System.Drawing.Size(23, 20)
        Me.PrcAdd.Text = "Add Files ..."
        '
        'PrcClr
        '
        Me.PrcClr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcClr.Image = CType(Resources.GetObject("PrcClr.Image"),System.Drawing.Image)
        Me.PrcClr.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcClr.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcClr.Name = "PrcClr"
        Me.PrcClr.Size = New System.Drawing.Size(23, 20)
        Me.PrcClr.Text = "Clear List"
        '
        'Frame6
        '
        Me.Frame6.Controls.Add(Me.StatusLayout)
        Me.Frame6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Frame6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame6.Location = New System.Drawing.Point(3, 398)
        Me.Frame6.Name = "Frame6"
        Me.Frame6.Size = New System.Drawing.Size(419, 44)
        Me.Frame6.TabIndex = 41
        Me.Frame6.TabStop = false
        Me.Frame6.Text = "Status"
        '
        'StatusLayout
        '
        Me.StatusLayout.ColumnCount = 3
        Me.StatusLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 51!))
        Me.StatusLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.StatusLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 66!))
        Me.StatusLayout.Controls.Add(Me.ProLbl, 0, 0)
        Me.StatusLayout.Controls.Add(Me.Label2, 2, 0)
        Me.StatusLayout.Controls.Add(Me.ProBar, 1, 0)
        Me.StatusLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatusLayout.Location = New System.Drawing.Point(3, 16)
        Me.StatusLayout.Name = "StatusLayout"
        Me.StatusLayout.RowCount = 1
        Me.StatusLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.StatusLayout.Size = New System.Drawing.Size(413, 25)
        Me.StatusLayout.TabIndex = 13
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.FrmLyo.Controls.Add(Me.ButtonLayout, 0, 3)
        Me.FrmLyo.Controls.Add(Me.Frame1, 0, 0)
        Me.FrmLyo.Controls.Add(Me.Frame6, 0, 2)
        Me.FrmLyo.Controls.Add(Me.GroupBox1, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 53!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38!))
        Me.FrmLyo.Size = New System.Drawing.Size(425, 483)
        Me.FrmLyo.TabIndex = 42
        '
        'ButtonLayout
        '
        Me.ButtonLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top  _
            Or System.Windows.Forms.AnchorStyles.Bottom),System.Windows.Forms.AnchorStyles)
        Me.ButtonLayout.ColumnCount = 3
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.Controls.Add(Me.Help, 2, 0)
        Me.ButtonLayout.Controls.Add(Me.Cancel, 1, 0)
        Me.ButtonLayout.Controls.Add(Me.Accept, 0, 0)
        Me.ButtonLayout.Location = New System.Drawing.Point(55, 448)
        Me.ButtonLayout.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ButtonLayout.Name = "ButtonLayout"
        Me.ButtonLayout.RowCount = 1
        Me.ButtonLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.ButtonLayout.Size = New System.Drawing.Size(314, 35)
        Me.ButtonLayout.TabIndex = 42
        '
        'Help
        '
        Me.Help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Help.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Help.Location = New System.Drawing.Point(211, 3)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(100, 29)
        Me.Help.TabIndex = 2
        Me.Help.Text = "Help ..."
        Me.Help.UseVisualStyleBackColor = true
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(107, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(98, 29)
        Me.Cancel.TabIndex = 1
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = true
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(98, 29)
        Me.Accept.TabIndex = 0
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = true
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TopLayout)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(3, 345)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(419, 47)
        Me.GroupBox1.TabIndex = 43
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "Vectorize Settings"
        '
        'TopLayout
        '
        Me.TopLayout.ColumnCount = 3
        Me.TopLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 51!))
        Me.TopLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.TopLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 66!))
        Me.TopLayout.Controls.Add(Me.TvsFil, 1, 0)
        Me.TopLayout.Controls.Add(Me.Label3, 0, 0)
        Me.TopLayout.Controls.Add(Me.TvsSel, 2, 0)
        Me.TopLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TopLayout.Location = New System.Drawing.Point(3, 16)
        Me.TopLayout.Name = "TopLayout"
        Me.TopLayout.RowCount = 1
        Me.TopLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.TopLayout.Size = New System.Drawing.Size(413, 28)
        Me.TopLayout.TabIndex = 3
        '
        'TvsFil
        '
        Me.TvsFil.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.TvsFil.Location = New System.Drawing.Point(54, 3)
        Me.TvsFil.Name = "TvsFil"
        Me.TvsFil.Size = New System.Drawing.Size(290, 20)
        Me.TvsFil.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = true
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(22, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(26, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "File:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TvsSel
        '
        Me.TvsSel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top  _
            Or System.Windows.Forms.AnchorStyles.Bottom)  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.TvsSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TvsSel.Location = New System.Drawing.Point(350, 3)
        Me.TvsSel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.TvsSel.Name = "TvsSel"
        Me.TvsSel.Size = New System.Drawing.Size(60, 25)
        Me.TvsSel.TabIndex = 0
        Me.TvsSel.Text = "Select ..."
        Me.TvsSel.UseVisualStyleBackColor = true
        '
        'ImgVecMul
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(431, 489)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.MinimumSize = New System.Drawing.Size(300, 400)
        Me.Name = "ImgVecMul"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = false
        Me.ShowInTaskbar = false
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Vectorize Multiple"
        Me.Frame1.ResumeLayout(false)
        Me.Frame1.PerformLayout
        Me.ToolStrip1.ResumeLayout(false)
        Me.ToolStrip1.PerformLayout
        Me.Frame6.ResumeLayout(false)
        Me.StatusLayout.ResumeLayout(false)
        Me.StatusLayout.PerformLayout
        Me.FrmLyo.ResumeLayout(false)
        Me.ButtonLayout.ResumeLayout(false)
        Me.GroupBox1.ResumeLayout(false)
        Me.TopLayout.ResumeLayout(false)
        Me.TopLayout.PerformLayout
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents ProBar As System.Windows.Forms.ProgressBar
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents ProLbl As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Frame6 As System.Windows.Forms.GroupBox
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ButtonLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Help As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents StatusLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TopLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TvsFil As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TvsSel As System.Windows.Forms.Button
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents FilNam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Vectorization As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _DwgCreated As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents PrcAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcClr As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrNew As System.Windows.Forms.ToolStripButton
End Class

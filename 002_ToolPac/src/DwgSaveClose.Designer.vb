<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DwgSaveClose
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DwgSaveClose))
        Me.DwgGrd = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DwgMnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MnuAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuNon = New System.Windows.Forms.ToolStripMenuItem()
        Me.DwgFrm = New System.Windows.Forms.GroupBox()
        Me.TopBar = New System.Windows.Forms.ToolStrip()
        Me.TbrAll = New System.Windows.Forms.ToolStripButton()
        Me.TbrNon = New System.Windows.Forms.ToolStripButton()
        Me.MainLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.SavMod = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Help = New System.Windows.Forms.Button()
        Me.DwgMnu.SuspendLayout()
        Me.DwgFrm.SuspendLayout()
        Me.TopBar.SuspendLayout()
        Me.MainLayout.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DwgGrd
        '
        Me.DwgGrd.AllowUserToAddRows = False
        Me.DwgGrd.AllowUserToDeleteRows = False
        Me.DwgGrd.AllowUserToResizeRows = False
        Me.DwgGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DwgGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DwgGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DwgGrd.ColumnHeadersHeight = 20
        Me.DwgGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4})
        Me.DwgGrd.ContextMenuStrip = Me.DwgMnu
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DwgGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.DwgGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DwgGrd.Location = New System.Drawing.Point(9, 44)
        Me.DwgGrd.Name = "DwgGrd"
        Me.DwgGrd.RowHeadersVisible = False
        Me.DwgGrd.RowTemplate.Height = 18
        Me.DwgGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DwgGrd.Size = New System.Drawing.Size(505, 260)
        Me.DwgGrd.TabIndex = 26
        '
        'Column1
        '
        Me.Column1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Column1.FillWeight = 3.0!
        Me.Column1.HeaderText = "*"
        Me.Column1.Name = "Column1"
        Me.Column1.Width = 17
        '
        'Column2
        '
        Me.Column2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column2.DefaultCellStyle = DataGridViewCellStyle3
        Me.Column2.FillWeight = 5.0!
        Me.Column2.HeaderText = "Mod"
        Me.Column2.Name = "Column2"
        Me.Column2.Width = 53
        '
        'Column3
        '
        Me.Column3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Column3.FillWeight = 20.0!
        Me.Column3.HeaderText = "Name"
        Me.Column3.Name = "Column3"
        Me.Column3.Width = 60
        '
        'Column4
        '
        Me.Column4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column4.FillWeight = 50.0!
        Me.Column4.HeaderText = "Path"
        Me.Column4.Name = "Column4"
        '
        'DwgMnu
        '
        Me.DwgMnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuAll, Me.MnuNon})
        Me.DwgMnu.Name = "DwgMnu"
        Me.DwgMnu.Size = New System.Drawing.Size(123, 48)
        '
        'MnuAll
        '
        Me.MnuAll.Name = "MnuAll"
        Me.MnuAll.Size = New System.Drawing.Size(122, 22)
        Me.MnuAll.Text = "Select All"
        '
        'MnuNon
        '
        Me.MnuNon.Name = "MnuNon"
        Me.MnuNon.Size = New System.Drawing.Size(122, 22)
        Me.MnuNon.Text = "Clear All"
        '
        'DwgFrm
        '
        Me.DwgFrm.Controls.Add(Me.DwgGrd)
        Me.DwgFrm.Controls.Add(Me.TopBar)
        Me.DwgFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DwgFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DwgFrm.Location = New System.Drawing.Point(3, 3)
        Me.DwgFrm.Name = "DwgFrm"
        Me.DwgFrm.Padding = New System.Windows.Forms.Padding(9, 6, 9, 6)
        Me.DwgFrm.Size = New System.Drawing.Size(523, 310)
        Me.DwgFrm.TabIndex = 27
        Me.DwgFrm.TabStop = False
        Me.DwgFrm.Text = "Drawings"
        '
        'TopBar
        '
        Me.TopBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TopBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrAll, Me.TbrNon})
        Me.TopBar.Location = New System.Drawing.Point(9, 19)
        Me.TopBar.Name = "TopBar"
        Me.TopBar.Padding = New System.Windows.Forms.Padding(0)
        Me.TopBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TopBar.Size = New System.Drawing.Size(505, 25)
        Me.TopBar.TabIndex = 27
        '
        'TbrAll
        '
        Me.TbrAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrAll.Image = CType(resources.GetObject("TbrAll.Image"), System.Drawing.Image)
        Me.TbrAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrAll.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrAll.Name = "TbrAll"
        Me.TbrAll.Size = New System.Drawing.Size(23, 22)
        Me.TbrAll.Text = "Select All"
        '
        'TbrNon
        '
        Me.TbrNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrNon.Image = CType(resources.GetObject("TbrNon.Image"), System.Drawing.Image)
        Me.TbrNon.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrNon.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrNon.Name = "TbrNon"
        Me.TbrNon.Size = New System.Drawing.Size(23, 22)
        Me.TbrNon.Text = "Clear All"
        '
        'MainLayout
        '
        Me.MainLayout.ColumnCount = 1
        Me.MainLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayout.Controls.Add(Me.DwgFrm, 0, 0)
        Me.MainLayout.Controls.Add(Me.SavMod, 0, 1)
        Me.MainLayout.Controls.Add(Me.TableLayoutPanel1, 0, 2)
        Me.MainLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainLayout.Location = New System.Drawing.Point(3, 3)
        Me.MainLayout.Name = "MainLayout"
        Me.MainLayout.RowCount = 3
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.MainLayout.Size = New System.Drawing.Size(529, 378)
        Me.MainLayout.TabIndex = 29
        '
        'SavMod
        '
        Me.SavMod.AutoSize = True
        Me.SavMod.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SavMod.Location = New System.Drawing.Point(3, 319)
        Me.SavMod.Name = "SavMod"
        Me.SavMod.Size = New System.Drawing.Size(213, 18)
        Me.SavMod.TabIndex = 0
        Me.SavMod.Text = "Save modified drawings before closing"
        Me.SavMod.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.Controls.Add(Me.Accept, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Help, 2, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(134, 343)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(260, 32)
        Me.TableLayoutPanel1.TabIndex = 33
        '
        'Accept
        '
        Me.Accept.BackColor = System.Drawing.SystemColors.Control
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(80, 26)
        Me.Accept.TabIndex = 29
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(89, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(80, 26)
        Me.Cancel.TabIndex = 28
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Help
        '
        Me.Help.BackColor = System.Drawing.SystemColors.Control
        Me.Help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Help.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Help.Location = New System.Drawing.Point(175, 3)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(82, 26)
        Me.Help.TabIndex = 30
        Me.Help.Text = "Help"
        Me.Help.UseVisualStyleBackColor = True
        '
        'DwgSaveClose
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(535, 384)
        Me.Controls.Add(Me.MainLayout)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DwgSaveClose"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Drawing "
        Me.DwgMnu.ResumeLayout(False)
        Me.DwgFrm.ResumeLayout(False)
        Me.DwgFrm.PerformLayout()
        Me.TopBar.ResumeLayout(False)
        Me.TopBar.PerformLayout()
        Me.MainLayout.ResumeLayout(False)
        Me.MainLayout.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DwgGrd As System.Windows.Forms.DataGridView
    Friend WithEvents DwgFrm As System.Windows.Forms.GroupBox
    Friend WithEvents MainLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SavMod As System.Windows.Forms.CheckBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents Help As System.Windows.Forms.Button
    Friend WithEvents DwgMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MnuAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuNon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XrefOpen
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
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SelAll = New System.Windows.Forms.Button()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.SessionLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.UseExi = New System.Windows.Forms.RadioButton()
        Me.UseNew = New System.Windows.Forms.RadioButton()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.TopLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.DwgSel = New System.Windows.Forms.Button()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me._Select = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me._Name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Qty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Path = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SelNon = New System.Windows.Forms.Button()
        Me.MainLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.Help = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Frame2.SuspendLayout()
        Me.SessionLayout.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.TopLayout.SuspendLayout()
        Me.MainLayout.SuspendLayout()
        Me.ButtonLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'SelAll
        '
        Me.SelAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SelAll.Location = New System.Drawing.Point(511, 35)
        Me.SelAll.Name = "SelAll"
        Me.SelAll.Size = New System.Drawing.Size(83, 26)
        Me.SelAll.TabIndex = 7
        Me.SelAll.Text = "Select All"
        Me.SelAll.UseVisualStyleBackColor = True
        '
        'Frame2
        '
        Me.MainLayout.SetColumnSpan(Me.Frame2, 2)
        Me.Frame2.Controls.Add(Me.SessionLayout)
        Me.Frame2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Frame2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame2.Location = New System.Drawing.Point(3, 377)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(609, 43)
        Me.Frame2.TabIndex = 1
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Session"
        '
        'SessionLayout
        '
        Me.SessionLayout.ColumnCount = 2
        Me.SessionLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.SessionLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.SessionLayout.Controls.Add(Me.UseExi, 0, 0)
        Me.SessionLayout.Controls.Add(Me.UseNew, 1, 0)
        Me.SessionLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SessionLayout.Location = New System.Drawing.Point(3, 16)
        Me.SessionLayout.Name = "SessionLayout"
        Me.SessionLayout.RowCount = 1
        Me.SessionLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.SessionLayout.Size = New System.Drawing.Size(603, 24)
        Me.SessionLayout.TabIndex = 13
        '
        'UseExi
        '
        Me.UseExi.AutoSize = True
        Me.UseExi.Checked = True
        Me.UseExi.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UseExi.Location = New System.Drawing.Point(3, 3)
        Me.UseExi.Name = "UseExi"
        Me.UseExi.Size = New System.Drawing.Size(189, 18)
        Me.UseExi.TabIndex = 11
        Me.UseExi.TabStop = True
        Me.UseExi.Text = "Open in current AutoCAD session"
        Me.UseExi.UseVisualStyleBackColor = True
        '
        'UseNew
        '
        Me.UseNew.AutoSize = True
        Me.UseNew.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UseNew.Location = New System.Drawing.Point(304, 3)
        Me.UseNew.Name = "UseNew"
        Me.UseNew.Size = New System.Drawing.Size(176, 18)
        Me.UseNew.TabIndex = 12
        Me.UseNew.Text = "Open in new AutoCAD session"
        Me.UseNew.UseVisualStyleBackColor = True
        '
        'Frame1
        '
        Me.MainLayout.SetColumnSpan(Me.Frame1, 2)
        Me.Frame1.Controls.Add(Me.TopLayout)
        Me.Frame1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Frame1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame1.Location = New System.Drawing.Point(3, 3)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.Frame1.Size = New System.Drawing.Size(609, 368)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Xref List"
        '
        'TopLayout
        '
        Me.TopLayout.ColumnCount = 2
        Me.TopLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TopLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 89.0!))
        Me.TopLayout.Controls.Add(Me.DwgSel, 1, 0)
        Me.TopLayout.Controls.Add(Me.PrcGrd, 0, 0)
        Me.TopLayout.Controls.Add(Me.SelAll, 1, 1)
        Me.TopLayout.Controls.Add(Me.SelNon, 1, 2)
        Me.TopLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TopLayout.Location = New System.Drawing.Point(6, 16)
        Me.TopLayout.Name = "TopLayout"
        Me.TopLayout.RowCount = 4
        Me.TopLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TopLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TopLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TopLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TopLayout.Size = New System.Drawing.Size(597, 346)
        Me.TopLayout.TabIndex = 10
        '
        'DwgSel
        '
        Me.DwgSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DwgSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DwgSel.Location = New System.Drawing.Point(511, 3)
        Me.DwgSel.Name = "DwgSel"
        Me.DwgSel.Size = New System.Drawing.Size(83, 26)
        Me.DwgSel.TabIndex = 8
        Me.DwgSel.Text = "Select <"
        Me.DwgSel.UseVisualStyleBackColor = True
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.AllowUserToResizeColumns = False
        Me.PrcGrd.AllowUserToResizeRows = False
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._Select, Me._Name, Me._Qty, Me._Path})
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle11
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(3, 3)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersVisible = False
        Me.TopLayout.SetRowSpan(Me.PrcGrd, 4)
        Me.PrcGrd.RowTemplate.Height = 21
        Me.PrcGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrcGrd.Size = New System.Drawing.Size(502, 340)
        Me.PrcGrd.TabIndex = 9
        '
        '_Select
        '
        Me._Select.HeaderText = "*"
        Me._Select.Name = "_Select"
        Me._Select.Width = 20
        '
        '_Name
        '
        Me._Name.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Name.HeaderText = "Name"
        Me._Name.Name = "_Name"
        Me._Name.ReadOnly = True
        Me._Name.Width = 59
        '
        '_Qty
        '
        Me._Qty.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Qty.HeaderText = "Qty"
        Me._Qty.Name = "_Qty"
        Me._Qty.ReadOnly = True
        Me._Qty.Width = 50
        '
        '_Path
        '
        Me._Path.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me._Path.HeaderText = "Path"
        Me._Path.Name = "_Path"
        Me._Path.ReadOnly = True
        '
        'SelNon
        '
        Me.SelNon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelNon.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SelNon.Location = New System.Drawing.Point(511, 67)
        Me.SelNon.Name = "SelNon"
        Me.SelNon.Size = New System.Drawing.Size(83, 26)
        Me.SelNon.TabIndex = 2
        Me.SelNon.Text = "Clear All"
        Me.SelNon.UseVisualStyleBackColor = True
        '
        'MainLayout
        '
        Me.MainLayout.ColumnCount = 2
        Me.MainLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.MainLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.MainLayout.Controls.Add(Me.ButtonLayout, 0, 2)
        Me.MainLayout.Controls.Add(Me.Frame1, 0, 0)
        Me.MainLayout.Controls.Add(Me.Frame2, 0, 1)
        Me.MainLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainLayout.Location = New System.Drawing.Point(3, 0)
        Me.MainLayout.Name = "MainLayout"
        Me.MainLayout.RowCount = 3
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 49.0!))
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.MainLayout.Size = New System.Drawing.Size(615, 462)
        Me.MainLayout.TabIndex = 6
        '
        'ButtonLayout
        '
        Me.ButtonLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.ButtonLayout.ColumnCount = 3
        Me.MainLayout.SetColumnSpan(Me.ButtonLayout, 2)
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.Controls.Add(Me.Help, 2, 0)
        Me.ButtonLayout.Controls.Add(Me.Cancel, 1, 0)
        Me.ButtonLayout.Controls.Add(Me.Accept, 0, 0)
        Me.ButtonLayout.Location = New System.Drawing.Point(150, 426)
        Me.ButtonLayout.Name = "ButtonLayout"
        Me.ButtonLayout.RowCount = 1
        Me.ButtonLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ButtonLayout.Size = New System.Drawing.Size(314, 33)
        Me.ButtonLayout.TabIndex = 8
        '
        'Help
        '
        Me.Help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Help.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Help.Location = New System.Drawing.Point(211, 3)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(100, 27)
        Me.Help.TabIndex = 2
        Me.Help.Text = "Help ..."
        Me.Help.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(107, 3)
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
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(98, 27)
        Me.Accept.TabIndex = 0
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'XrefOpen
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(621, 465)
        Me.Controls.Add(Me.MainLayout)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(435, 300)
        Me.Name = "XrefOpen"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Xref Open"
        Me.Frame2.ResumeLayout(False)
        Me.SessionLayout.ResumeLayout(False)
        Me.SessionLayout.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.TopLayout.ResumeLayout(False)
        Me.MainLayout.ResumeLayout(False)
        Me.ButtonLayout.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents SelAll As System.Windows.Forms.Button
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents SelNon As System.Windows.Forms.Button
    Public WithEvents DwgSel As System.Windows.Forms.Button
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents MainLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ButtonLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Help As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents TopLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents UseNew As System.Windows.Forms.RadioButton
    Friend WithEvents UseExi As System.Windows.Forms.RadioButton
    Friend WithEvents _Select As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents _Name As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Qty As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Path As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SessionLayout As System.Windows.Forms.TableLayoutPanel

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DwgPurgeBak
              Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.FilFrm = New System.Windows.Forms.GroupBox()
        Me.FilGrd = New System.Windows.Forms.DataGridView()
        Me._Purge = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me._Preview = New System.Windows.Forms.DataGridViewImageColumn()
        Me._Name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Size = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Date = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Version = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Folder = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Help = New System.Windows.Forms.Button()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.ParmLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.SrcFol = New System.Windows.Forms.Button()
        Me.RooTxt = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RooSel = New System.Windows.Forms.Button()
        Me.FilFrm.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.ButtonLayout.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.ParmLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'FilFrm
        '
        Me.FilFrm.Controls.Add(Me.FilGrd)
        Me.FilFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FilFrm.Location = New System.Drawing.Point(3, 52)
        Me.FilFrm.Name = "FilFrm"
        Me.FilFrm.Padding = New System.Windows.Forms.Padding(9, 6, 9, 9)
        Me.FilFrm.Size = New System.Drawing.Size(633, 435)
        Me.FilFrm.TabIndex = 0
        Me.FilFrm.TabStop = False
        Me.FilFrm.Text = "Files"
        '
        'FilGrd
        '
        Me.FilGrd.AllowUserToAddRows = False
        Me.FilGrd.AllowUserToDeleteRows = False
        Me.FilGrd.AllowUserToOrderColumns = True
        Me.FilGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.FilGrd.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.FilGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FilGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.FilGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.FilGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._Purge, Me._Preview, Me._Name, Me._Size, Me._Date, Me._Version, Me._Folder})
        Me.FilGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilGrd.Location = New System.Drawing.Point(9, 19)
        Me.FilGrd.Name = "FilGrd"
        Me.FilGrd.RowHeadersVisible = False
        Me.FilGrd.RowTemplate.Height = 18
        Me.FilGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.FilGrd.Size = New System.Drawing.Size(615, 407)
        Me.FilGrd.TabIndex = 28
        '
        '_Purge
        '
        Me._Purge.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Purge.HeaderText = "Purge"
        Me._Purge.Name = "_Purge"
        Me._Purge.Width = 41
        '
        '_Preview
        '
        Me._Preview.HeaderText = "Preview"
        Me._Preview.Name = "_Preview"
        Me._Preview.Width = 51
        '
        '_Name
        '
        Me._Name.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Name.HeaderText = "Name"
        Me._Name.Name = "_Name"
        Me._Name.Width = 60
        '
        '_Size
        '
        Me._Size.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me._Size.DefaultCellStyle = DataGridViewCellStyle2
        Me._Size.HeaderText = "Size"
        Me._Size.Name = "_Size"
        Me._Size.Width = 52
        '
        '_Date
        '
        Me._Date.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me._Date.DefaultCellStyle = DataGridViewCellStyle3
        Me._Date.HeaderText = "Date"
        Me._Date.Name = "_Date"
        Me._Date.Width = 55
        '
        '_Version
        '
        Me._Version.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me._Version.DefaultCellStyle = DataGridViewCellStyle4
        Me._Version.HeaderText = "Vers"
        Me._Version.Name = "_Version"
        Me._Version.Width = 53
        '
        '_Folder
        '
        Me._Folder.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me._Folder.HeaderText = "Folder"
        Me._Folder.Name = "_Folder"
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.ButtonLayout, 0, 2)
        Me.FrmLyo.Controls.Add(Me.FilFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 49.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(639, 528)
        Me.FrmLyo.TabIndex = 1
        '
        'ButtonLayout
        '
        Me.ButtonLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.ButtonLayout.ColumnCount = 3
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.Controls.Add(Me.Accept, 0, 0)
        Me.ButtonLayout.Controls.Add(Me.Cancel, 1, 0)
        Me.ButtonLayout.Controls.Add(Me.Help, 2, 0)
        Me.ButtonLayout.Location = New System.Drawing.Point(189, 493)
        Me.ButtonLayout.Name = "ButtonLayout"
        Me.ButtonLayout.RowCount = 1
        Me.ButtonLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ButtonLayout.Size = New System.Drawing.Size(260, 32)
        Me.ButtonLayout.TabIndex = 33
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
        'PrmFrm
        '
        Me.PrmFrm.Controls.Add(Me.ParmLayout)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrmFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Padding = New System.Windows.Forms.Padding(6, 0, 6, 6)
        Me.PrmFrm.Size = New System.Drawing.Size(633, 43)
        Me.PrmFrm.TabIndex = 35
        Me.PrmFrm.TabStop = False
        Me.PrmFrm.Text = "Parameters"
        '
        'ParmLayout
        '
        Me.ParmLayout.ColumnCount = 4
        Me.ParmLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 72.0!))
        Me.ParmLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ParmLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.ParmLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.ParmLayout.Controls.Add(Me.SrcFol, 3, 0)
        Me.ParmLayout.Controls.Add(Me.RooTxt, 1, 0)
        Me.ParmLayout.Controls.Add(Me.Label1, 0, 0)
        Me.ParmLayout.Controls.Add(Me.RooSel, 2, 0)
        Me.ParmLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParmLayout.Location = New System.Drawing.Point(6, 13)
        Me.ParmLayout.Margin = New System.Windows.Forms.Padding(0)
        Me.ParmLayout.Name = "ParmLayout"
        Me.ParmLayout.RowCount = 1
        Me.ParmLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ParmLayout.Size = New System.Drawing.Size(621, 24)
        Me.ParmLayout.TabIndex = 0
        '
        'SrcFol
        '
        Me.SrcFol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcFol.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcFol.Location = New System.Drawing.Point(546, 0)
        Me.SrcFol.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcFol.Name = "SrcFol"
        Me.SrcFol.Size = New System.Drawing.Size(75, 24)
        Me.SrcFol.TabIndex = 3
        Me.SrcFol.Text = "Search"
        Me.SrcFol.UseVisualStyleBackColor = True
        '
        'RooTxt
        '
        Me.RooTxt.AutoSize = True
        Me.RooTxt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RooTxt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RooTxt.Location = New System.Drawing.Point(75, 6)
        Me.RooTxt.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.RooTxt.Name = "RooTxt"
        Me.RooTxt.Size = New System.Drawing.Size(393, 18)
        Me.RooTxt.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(0, 6)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 18)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Search Root:"
        '
        'RooSel
        '
        Me.RooSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RooSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RooSel.Location = New System.Drawing.Point(471, 0)
        Me.RooSel.Margin = New System.Windows.Forms.Padding(0)
        Me.RooSel.Name = "RooSel"
        Me.RooSel.Size = New System.Drawing.Size(75, 24)
        Me.RooSel.TabIndex = 2
        Me.RooSel.Text = "Select ..."
        Me.RooSel.UseVisualStyleBackColor = True
        '
        'DwgPurgeBak
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(645, 531)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DwgPurgeBak"
        Me.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Drawing Purge Backup"
        Me.FilFrm.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.ButtonLayout.ResumeLayout(False)
        Me.PrmFrm.ResumeLayout(False)
        Me.ParmLayout.ResumeLayout(False)
        Me.ParmLayout.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FilFrm As GroupBox
    Friend WithEvents FilGrd As DataGridView
    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents ButtonLayout As TableLayoutPanel
    Public WithEvents Accept As Button
    Public WithEvents Cancel As Button
    Public WithEvents Help As Button
    Friend WithEvents _Purge As DataGridViewCheckBoxColumn
    Friend WithEvents _Preview As DataGridViewImageColumn
    Friend WithEvents _Name As DataGridViewTextBoxColumn
    Friend WithEvents _Size As DataGridViewTextBoxColumn
    Friend WithEvents _Date As DataGridViewTextBoxColumn
    Friend WithEvents _Version As DataGridViewTextBoxColumn
    Friend WithEvents _Folder As DataGridViewTextBoxColumn
    Friend WithEvents PrmFrm As GroupBox
    Friend WithEvents ParmLayout As TableLayoutPanel
    Friend WithEvents SrcFol As Button
    Friend WithEvents RooTxt As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents RooSel As Button
End Class

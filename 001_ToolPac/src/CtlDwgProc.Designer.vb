<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlDwgProc
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.ProFrm = New System.Windows.Forms.GroupBox
        Me.ProLyo = New System.Windows.Forms.TableLayoutPanel
        Me.PrcLst = New System.Windows.Forms.DataGridView
        Me.ClrLst = New System.Windows.Forms.Button
        Me.SavLst = New System.Windows.Forms.Button
        Me.AddLst = New System.Windows.Forms.Button
        Me.IncSub = New System.Windows.Forms.CheckBox
        Me.AddFil = New System.Windows.Forms.Button
        Me.AddFol = New System.Windows.Forms.Button
        Me.FilNam = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.StaOne = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.StaTwo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PrcRes = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ProFrm.SuspendLayout()
        Me.ProLyo.SuspendLayout()
        CType(Me.PrcLst, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ProFrm
        '
        Me.ProFrm.Controls.Add(Me.ProLyo)
        Me.ProFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProFrm.Location = New System.Drawing.Point(0, 0)
        Me.ProFrm.Name = "ProFrm"
        Me.ProFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.ProFrm.Size = New System.Drawing.Size(362, 168)
        Me.ProFrm.TabIndex = 1
        Me.ProFrm.TabStop = False
        Me.ProFrm.Text = "Process Files"
        '
        'ProLyo
        '
        Me.ProLyo.AutoSize = True
        Me.ProLyo.ColumnCount = 2
        Me.ProLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ProLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.ProLyo.Controls.Add(Me.PrcLst, 0, 0)
        Me.ProLyo.Controls.Add(Me.ClrLst, 1, 0)
        Me.ProLyo.Controls.Add(Me.SavLst, 1, 5)
        Me.ProLyo.Controls.Add(Me.AddLst, 1, 2)
        Me.ProLyo.Controls.Add(Me.IncSub, 1, 4)
        Me.ProLyo.Controls.Add(Me.AddFil, 1, 1)
        Me.ProLyo.Controls.Add(Me.AddFol, 1, 3)
        Me.ProLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProLyo.Location = New System.Drawing.Point(6, 19)
        Me.ProLyo.Name = "ProLyo"
        Me.ProLyo.RowCount = 7
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ProLyo.Size = New System.Drawing.Size(350, 143)
        Me.ProLyo.TabIndex = 22
        '
        'PrcLst
        '
        Me.PrcLst.AllowDrop = True
        Me.PrcLst.AllowUserToAddRows = False
        Me.PrcLst.AllowUserToDeleteRows = False
        Me.PrcLst.AllowUserToResizeRows = False
        Me.PrcLst.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.PrcLst.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcLst.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FilNam, Me.StaOne, Me.StaTwo, Me.PrcRes})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcLst.DefaultCellStyle = DataGridViewCellStyle1
        Me.PrcLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcLst.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.PrcLst.Location = New System.Drawing.Point(3, 0)
        Me.PrcLst.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.PrcLst.MultiSelect = False
        Me.PrcLst.Name = "PrcLst"
        Me.PrcLst.ReadOnly = True
        Me.PrcLst.RowHeadersVisible = False
        Me.PrcLst.RowHeadersWidth = 18
        Me.ProLyo.SetRowSpan(Me.PrcLst, 7)
        Me.PrcLst.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrcLst.Size = New System.Drawing.Size(258, 143)
        Me.PrcLst.TabIndex = 0
        '
        'ClrLst
        '
        Me.ClrLst.AutoSize = True
        Me.ClrLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClrLst.Location = New System.Drawing.Point(267, 0)
        Me.ClrLst.Margin = New System.Windows.Forms.Padding(3, 0, 3, 1)
        Me.ClrLst.Name = "ClrLst"
        Me.ClrLst.Size = New System.Drawing.Size(80, 23)
        Me.ClrLst.TabIndex = 1
        Me.ClrLst.Text = "Clear"
        Me.ClrLst.UseVisualStyleBackColor = True
        '
        'SavLst
        '
        Me.SavLst.AutoSize = True
        Me.SavLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SavLst.Location = New System.Drawing.Point(267, 119)
        Me.SavLst.Margin = New System.Windows.Forms.Padding(3, 1, 3, 0)
        Me.SavLst.Name = "SavLst"
        Me.SavLst.Size = New System.Drawing.Size(80, 23)
        Me.SavLst.TabIndex = 6
        Me.SavLst.Text = "Save List ..."
        Me.SavLst.UseVisualStyleBackColor = True
        '
        'AddLst
        '
        Me.AddLst.AutoSize = True
        Me.AddLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddLst.Location = New System.Drawing.Point(267, 50)
        Me.AddLst.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.AddLst.Name = "AddLst"
        Me.AddLst.Size = New System.Drawing.Size(80, 23)
        Me.AddLst.TabIndex = 2
        Me.AddLst.Text = "Add List ..."
        Me.AddLst.UseVisualStyleBackColor = True
        '
        'IncSub
        '
        Me.IncSub.AutoSize = True
        Me.IncSub.Dock = System.Windows.Forms.DockStyle.Fill
        Me.IncSub.Location = New System.Drawing.Point(267, 100)
        Me.IncSub.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.IncSub.Name = "IncSub"
        Me.IncSub.Size = New System.Drawing.Size(80, 17)
        Me.IncSub.TabIndex = 5
        Me.IncSub.Text = "Subfolders"
        Me.IncSub.UseVisualStyleBackColor = True
        '
        'AddFil
        '
        Me.AddFil.AutoSize = True
        Me.AddFil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddFil.Location = New System.Drawing.Point(267, 25)
        Me.AddFil.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.AddFil.Name = "AddFil"
        Me.AddFil.Size = New System.Drawing.Size(80, 23)
        Me.AddFil.TabIndex = 3
        Me.AddFil.Text = "Add Files ..."
        Me.AddFil.UseVisualStyleBackColor = True
        '
        'AddFol
        '
        Me.AddFol.AutoSize = True
        Me.AddFol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddFol.Location = New System.Drawing.Point(267, 75)
        Me.AddFol.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.AddFol.Name = "AddFol"
        Me.AddFol.Size = New System.Drawing.Size(80, 23)
        Me.AddFol.TabIndex = 4
        Me.AddFol.Text = "Add Folder ..."
        Me.AddFol.UseVisualStyleBackColor = True
        '
        'FilNam
        '
        Me.FilNam.FillWeight = 199.2745!
        Me.FilNam.HeaderText = "File Name"
        Me.FilNam.Name = "FilNam"
        Me.FilNam.ReadOnly = True
        '
        'StaOne
        '
        Me.StaOne.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.StaOne.FillWeight = 44.05062!
        Me.StaOne.HeaderText = "Before"
        Me.StaOne.Name = "StaOne"
        Me.StaOne.ReadOnly = True
        Me.StaOne.Width = 63
        '
        'StaTwo
        '
        Me.StaTwo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.StaTwo.FillWeight = 40.60914!
        Me.StaTwo.HeaderText = "After"
        Me.StaTwo.Name = "StaTwo"
        Me.StaTwo.ReadOnly = True
        Me.StaTwo.Width = 54
        '
        'PrcRes
        '
        Me.PrcRes.FillWeight = 116.0657!
        Me.PrcRes.HeaderText = "Results"
        Me.PrcRes.Name = "PrcRes"
        Me.PrcRes.ReadOnly = True
        '
        'CtlDwgProc
        '
        Me.Controls.Add(Me.ProFrm)
        Me.Name = "CtlDwgProc"
        Me.Size = New System.Drawing.Size(362, 168)
        Me.ProFrm.ResumeLayout(False)
        Me.ProFrm.PerformLayout()
        Me.ProLyo.ResumeLayout(False)
        Me.ProLyo.PerformLayout()
        CType(Me.PrcLst, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ProFrm As System.Windows.Forms.GroupBox
    Friend WithEvents ProLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ClrLst As System.Windows.Forms.Button
    Friend WithEvents SavLst As System.Windows.Forms.Button
    Friend WithEvents AddLst As System.Windows.Forms.Button
    Friend WithEvents IncSub As System.Windows.Forms.CheckBox
    Friend WithEvents AddFil As System.Windows.Forms.Button
    Friend WithEvents AddFol As System.Windows.Forms.Button
    Public WithEvents PrcLst As System.Windows.Forms.DataGridView
    Friend WithEvents FilNam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StaOne As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StaTwo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrcRes As System.Windows.Forms.DataGridViewTextBoxColumn

End Class

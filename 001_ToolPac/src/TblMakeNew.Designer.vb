<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TblMakeNew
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
        Me.components = New System.ComponentModel.Container()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.AreLbl = New System.Windows.Forms.Label()
        Me.ActLbl = New System.Windows.Forms.Label()
        Me.DocFrm = New System.Windows.Forms.GroupBox()
        Me.DocLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LimLbl = New System.Windows.Forms.Label()
        Me.ActSel = New System.Windows.Forms.Button()
        Me.AreNam = New System.Windows.Forms.ComboBox()
        Me.ActFil = New System.Windows.Forms.Label()
        Me.AreLim = New System.Windows.Forms.TextBox()
        Me.TooTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.DocFrm.SuspendLayout()
        Me.DocLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Accept
        '
        Me.Accept.BackColor = System.Drawing.SystemColors.Control
        Me.Accept.Cursor = System.Windows.Forms.Cursors.Default
        Me.Accept.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Enabled = False
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Accept.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Accept.Size = New System.Drawing.Size(73, 28)
        Me.Accept.TabIndex = 3
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel.Location = New System.Drawing.Point(82, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel.Size = New System.Drawing.Size(73, 28)
        Me.Cancel.TabIndex = 4
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
        Me.ShoHlp.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ShoHlp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShoHlp.Location = New System.Drawing.Point(161, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShoHlp.Size = New System.Drawing.Size(73, 28)
        Me.ShoHlp.TabIndex = 5
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'AreLbl
        '
        Me.AreLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.AreLbl.AutoSize = True
        Me.AreLbl.BackColor = System.Drawing.SystemColors.Control
        Me.AreLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.AreLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.AreLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AreLbl.Location = New System.Drawing.Point(3, 69)
        Me.AreLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.AreLbl.Name = "AreLbl"
        Me.AreLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AreLbl.Size = New System.Drawing.Size(32, 13)
        Me.AreLbl.TabIndex = 0
        Me.AreLbl.Text = "Area:"
        Me.AreLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ActLbl
        '
        Me.ActLbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ActLbl.AutoSize = True
        Me.ActLbl.BackColor = System.Drawing.SystemColors.Control
        Me.ActLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.ActLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ActLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ActLbl.Location = New System.Drawing.Point(9, 3)
        Me.ActLbl.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.ActLbl.Name = "ActLbl"
        Me.ActLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ActLbl.Size = New System.Drawing.Size(26, 13)
        Me.ActLbl.TabIndex = 0
        Me.ActLbl.Text = "File:"
        Me.ActLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'DocFrm
        '
        Me.DocFrm.BackColor = System.Drawing.SystemColors.Control
        Me.DocFrm.Controls.Add(Me.DocLyo)
        Me.DocFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DocFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DocFrm.Location = New System.Drawing.Point(3, 3)
        Me.DocFrm.Name = "DocFrm"
        Me.DocFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DocFrm.Size = New System.Drawing.Size(278, 134)
        Me.DocFrm.TabIndex = 0
        Me.DocFrm.TabStop = False
        Me.DocFrm.Text = "Process Spreadsheet"
        '
        'DocLyo
        '
        Me.DocLyo.ColumnCount = 3
        Me.DocLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DocLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DocLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DocLyo.Controls.Add(Me.LimLbl, 0, 2)
        Me.DocLyo.Controls.Add(Me.ActSel, 2, 0)
        Me.DocLyo.Controls.Add(Me.AreNam, 1, 1)
        Me.DocLyo.Controls.Add(Me.ActLbl, 0, 0)
        Me.DocLyo.Controls.Add(Me.ActFil, 1, 0)
        Me.DocLyo.Controls.Add(Me.AreLbl, 0, 1)
        Me.DocLyo.Controls.Add(Me.AreLim, 1, 2)
        Me.DocLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocLyo.Location = New System.Drawing.Point(3, 16)
        Me.DocLyo.Name = "DocLyo"
        Me.DocLyo.RowCount = 3
        Me.DocLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DocLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DocLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DocLyo.Size = New System.Drawing.Size(272, 115)
        Me.DocLyo.TabIndex = 0
        '
        'LimLbl
        '
        Me.LimLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LimLbl.AutoSize = True
        Me.LimLbl.BackColor = System.Drawing.SystemColors.Control
        Me.LimLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.LimLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LimLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LimLbl.Location = New System.Drawing.Point(4, 95)
        Me.LimLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.LimLbl.Name = "LimLbl"
        Me.LimLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LimLbl.Size = New System.Drawing.Size(31, 13)
        Me.LimLbl.TabIndex = 2
        Me.LimLbl.Text = "Limit:"
        Me.LimLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ActSel
        '
        Me.ActSel.AutoSize = True
        Me.ActSel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ActSel.BackColor = System.Drawing.SystemColors.Control
        Me.ActSel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ActSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ActSel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ActSel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ActSel.Location = New System.Drawing.Point(239, 3)
        Me.ActSel.Name = "ActSel"
        Me.ActSel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ActSel.Size = New System.Drawing.Size(30, 22)
        Me.ActSel.TabIndex = 0
        Me.ActSel.Text = "..."
        Me.ActSel.UseVisualStyleBackColor = True
        '
        'AreNam
        '
        Me.AreNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AreNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AreNam.FormattingEnabled = True
        Me.AreNam.Location = New System.Drawing.Point(38, 65)
        Me.AreNam.Name = "AreNam"
        Me.AreNam.Size = New System.Drawing.Size(195, 21)
        Me.AreNam.TabIndex = 1
        '
        'ActFil
        '
        Me.ActFil.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ActFil.BackColor = System.Drawing.SystemColors.Control
        Me.ActFil.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ActFil.Cursor = System.Windows.Forms.Cursors.Default
        Me.ActFil.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ActFil.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ActFil.Location = New System.Drawing.Point(38, 3)
        Me.ActFil.Margin = New System.Windows.Forms.Padding(3)
        Me.ActFil.Name = "ActFil"
        Me.ActFil.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ActFil.Size = New System.Drawing.Size(195, 56)
        Me.ActFil.TabIndex = 0
        '
        'AreLim
        '
        Me.AreLim.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AreLim.Location = New System.Drawing.Point(38, 92)
        Me.AreLim.Name = "AreLim"
        Me.AreLim.Size = New System.Drawing.Size(195, 20)
        Me.AreLim.TabIndex = 3
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.DocFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(284, 174)
        Me.FrmLyo.TabIndex = 6
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(23, 140)
        Me.BtnLyo.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(237, 34)
        Me.BtnLyo.TabIndex = 7
        '
        'TblCreateNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(290, 180)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 210)
        Me.Name = "TblCreateNew"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Link2CAD Table Add"
        Me.DocFrm.ResumeLayout(False)
        Me.DocLyo.ResumeLayout(False)
        Me.DocLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents AreLbl As System.Windows.Forms.Label
    Public WithEvents ActLbl As System.Windows.Forms.Label
    Public WithEvents DocFrm As System.Windows.Forms.GroupBox
    Public WithEvents ActFil As System.Windows.Forms.Label
    Friend WithEvents TooTip As System.Windows.Forms.ToolTip
    Friend WithEvents DocLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents ActSel As System.Windows.Forms.Button
    Friend WithEvents AreNam As System.Windows.Forms.ComboBox
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents LimLbl As System.Windows.Forms.Label
    Friend WithEvents AreLim As System.Windows.Forms.TextBox

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnnIncrFill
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
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BegTxt = New System.Windows.Forms.TextBox()
        Me.BegLab = New System.Windows.Forms.Label()
        Me.SufTxt = New System.Windows.Forms.TextBox()
        Me.SufLbl = New System.Windows.Forms.Label()
        Me.PreLab = New System.Windows.Forms.Label()
        Me.PreTxt = New System.Windows.Forms.TextBox()
        Me.IncLbl = New System.Windows.Forms.Label()
        Me.IncTxt = New System.Windows.Forms.TextBox()
        Me.RepLbl = New System.Windows.Forms.Label()
        Me.RepTxt = New System.Windows.Forms.TextBox()
        Me.DecLbl = New System.Windows.Forms.Label()
        Me.DecTxt = New System.Windows.Forms.ComboBox()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Help = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = True
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrmFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.PrmFrm.Size = New System.Drawing.Size(186, 182)
        Me.PrmFrm.TabIndex = 28
        Me.PrmFrm.TabStop = False
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.ColumnCount = 2
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.Controls.Add(Me.BegTxt, 1, 2)
        Me.PrmLyo.Controls.Add(Me.BegLab, 0, 2)
        Me.PrmLyo.Controls.Add(Me.SufTxt, 1, 1)
        Me.PrmLyo.Controls.Add(Me.SufLbl, 0, 1)
        Me.PrmLyo.Controls.Add(Me.PreLab, 0, 0)
        Me.PrmLyo.Controls.Add(Me.PreTxt, 1, 0)
        Me.PrmLyo.Controls.Add(Me.IncLbl, 0, 3)
        Me.PrmLyo.Controls.Add(Me.IncTxt, 1, 3)
        Me.PrmLyo.Controls.Add(Me.RepLbl, 0, 4)
        Me.PrmLyo.Controls.Add(Me.RepTxt, 1, 4)
        Me.PrmLyo.Controls.Add(Me.DecLbl, 0, 5)
        Me.PrmLyo.Controls.Add(Me.DecTxt, 1, 5)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(6, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 7
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.Size = New System.Drawing.Size(174, 160)
        Me.PrmLyo.TabIndex = 99
        '
        'BegTxt
        '
        Me.BegTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BegTxt.Location = New System.Drawing.Point(66, 55)
        Me.BegTxt.Name = "BegTxt"
        Me.BegTxt.Size = New System.Drawing.Size(105, 20)
        Me.BegTxt.TabIndex = 2
        '
        'BegLab
        '
        Me.BegLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.BegLab.AutoSize = True
        Me.BegLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BegLab.Location = New System.Drawing.Point(14, 58)
        Me.BegLab.Name = "BegLab"
        Me.BegLab.Size = New System.Drawing.Size(46, 13)
        Me.BegLab.TabIndex = 4
        Me.BegLab.Text = "Starting:"
        Me.BegLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SufTxt
        '
        Me.SufTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SufTxt.Location = New System.Drawing.Point(66, 29)
        Me.SufTxt.Name = "SufTxt"
        Me.SufTxt.Size = New System.Drawing.Size(105, 20)
        Me.SufTxt.TabIndex = 1
        '
        'SufLbl
        '
        Me.SufLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SufLbl.AutoSize = True
        Me.SufLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SufLbl.Location = New System.Drawing.Point(24, 32)
        Me.SufLbl.Name = "SufLbl"
        Me.SufLbl.Size = New System.Drawing.Size(36, 13)
        Me.SufLbl.TabIndex = 2
        Me.SufLbl.Text = "Suffix:"
        Me.SufLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PreLab
        '
        Me.PreLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.PreLab.AutoSize = True
        Me.PreLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PreLab.Location = New System.Drawing.Point(24, 6)
        Me.PreLab.Name = "PreLab"
        Me.PreLab.Size = New System.Drawing.Size(36, 13)
        Me.PreLab.TabIndex = 0
        Me.PreLab.Text = "Prefix:"
        Me.PreLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PreTxt
        '
        Me.PreTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PreTxt.Location = New System.Drawing.Point(66, 3)
        Me.PreTxt.Name = "PreTxt"
        Me.PreTxt.Size = New System.Drawing.Size(105, 20)
        Me.PreTxt.TabIndex = 0
        '
        'IncLbl
        '
        Me.IncLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.IncLbl.AutoSize = True
        Me.IncLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.IncLbl.Location = New System.Drawing.Point(3, 84)
        Me.IncLbl.Name = "IncLbl"
        Me.IncLbl.Size = New System.Drawing.Size(57, 13)
        Me.IncLbl.TabIndex = 6
        Me.IncLbl.Text = "Increment:"
        Me.IncLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IncTxt
        '
        Me.IncTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.IncTxt.Location = New System.Drawing.Point(66, 81)
        Me.IncTxt.Name = "IncTxt"
        Me.IncTxt.Size = New System.Drawing.Size(105, 20)
        Me.IncTxt.TabIndex = 3
        '
        'RepLbl
        '
        Me.RepLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.RepLbl.AutoSize = True
        Me.RepLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RepLbl.Location = New System.Drawing.Point(15, 110)
        Me.RepLbl.Name = "RepLbl"
        Me.RepLbl.Size = New System.Drawing.Size(45, 13)
        Me.RepLbl.TabIndex = 8
        Me.RepLbl.Text = "Repeat:"
        Me.RepLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RepTxt
        '
        Me.RepTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RepTxt.Location = New System.Drawing.Point(66, 107)
        Me.RepTxt.Name = "RepTxt"
        Me.RepTxt.Size = New System.Drawing.Size(105, 20)
        Me.RepTxt.TabIndex = 4
        '
        'DecLbl
        '
        Me.DecLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DecLbl.AutoSize = True
        Me.DecLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DecLbl.Location = New System.Drawing.Point(7, 137)
        Me.DecLbl.Name = "DecLbl"
        Me.DecLbl.Size = New System.Drawing.Size(53, 13)
        Me.DecLbl.TabIndex = 9
        Me.DecLbl.Text = "Decimals:"
        Me.DecLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DecTxt
        '
        Me.DecTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DecTxt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DecTxt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DecTxt.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8"})
        Me.DecTxt.Location = New System.Drawing.Point(66, 133)
        Me.DecTxt.Name = "DecTxt"
        Me.DecTxt.Size = New System.Drawing.Size(105, 21)
        Me.DecTxt.TabIndex = 5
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
        Me.BtnLyo.Controls.Add(Me.Help, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(3, 191)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(186, 32)
        Me.BtnLyo.TabIndex = 33
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(56, 26)
        Me.Accept.TabIndex = 29
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(65, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(56, 26)
        Me.Cancel.TabIndex = 28
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Help
        '
        Me.Help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Help.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Help.Location = New System.Drawing.Point(127, 3)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(56, 26)
        Me.Help.TabIndex = 30
        Me.Help.Text = "Help"
        Me.Help.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(192, 226)
        Me.FrmLyo.TabIndex = 30
        '
        'AnnIncrFill
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(198, 232)
        Me.Controls.Add(Me.FrmLyo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AnnIncrFill"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Incremental Fill"
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents Help As System.Windows.Forms.Button
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PreLab As System.Windows.Forms.Label
    Friend WithEvents PreTxt As System.Windows.Forms.TextBox
    Friend WithEvents SufTxt As System.Windows.Forms.TextBox
    Friend WithEvents SufLbl As System.Windows.Forms.Label
    Friend WithEvents BegTxt As System.Windows.Forms.TextBox
    Friend WithEvents BegLab As System.Windows.Forms.Label
    Friend WithEvents IncLbl As System.Windows.Forms.Label
    Friend WithEvents IncTxt As System.Windows.Forms.TextBox
    Friend WithEvents RepLbl As System.Windows.Forms.Label
    Friend WithEvents RepTxt As System.Windows.Forms.TextBox
    Friend WithEvents DecLbl As System.Windows.Forms.Label
    Friend WithEvents DecTxt As System.Windows.Forms.ComboBox
End Class

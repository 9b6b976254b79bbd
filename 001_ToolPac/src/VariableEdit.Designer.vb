<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VariableEdit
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
        Me.VarRes = New System.Windows.Forms.Button()
        Me.AcdFrm = New System.Windows.Forms.GroupBox()
        Me.AcdPan = New System.Windows.Forms.Panel()
        Me.AcdHlp = New System.Windows.Forms.WebBrowser()
        Me.VarVal = New System.Windows.Forms.TextBox()
        Me.VarFrm = New System.Windows.Forms.GroupBox()
        Me.VarLst = New System.Windows.Forms.ListBox()
        Me.ValFrm = New System.Windows.Forms.GroupBox()
        Me.ValLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.VarChg = New System.Windows.Forms.Button()
        Me.OptFrm = New System.Windows.Forms.GroupBox()
        Me.OptLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.VarLod = New System.Windows.Forms.Button()
        Me.VarPrt = New System.Windows.Forms.Button()
        Me.VarSav = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.LftLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.AcdFrm.SuspendLayout()
        Me.AcdPan.SuspendLayout()
        Me.VarFrm.SuspendLayout()
        Me.ValFrm.SuspendLayout()
        Me.ValLyo.SuspendLayout()
        Me.OptFrm.SuspendLayout()
        Me.OptLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.LftLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'VarRes
        '
        Me.VarRes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VarRes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.VarRes.Font = New System.Drawing.Font("Wingdings", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.VarRes.Location = New System.Drawing.Point(180, 3)
        Me.VarRes.Name = "VarRes"
        Me.VarRes.Size = New System.Drawing.Size(27, 20)
        Me.VarRes.TabIndex = 2
        Me.VarRes.Text = "û"
        Me.VarRes.UseVisualStyleBackColor = True
        '
        'AcdFrm
        '
        Me.AcdFrm.Controls.Add(Me.AcdPan)
        Me.AcdFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AcdFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AcdFrm.Location = New System.Drawing.Point(231, 3)
        Me.AcdFrm.Name = "AcdFrm"
        Me.AcdFrm.Padding = New System.Windows.Forms.Padding(9, 6, 9, 9)
        Me.AcdFrm.Size = New System.Drawing.Size(680, 449)
        Me.AcdFrm.TabIndex = 32
        Me.AcdFrm.TabStop = False
        Me.AcdFrm.Text = "AutoCAD Help"
        '
        'AcdPan
        '
        Me.AcdPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.AcdPan.Controls.Add(Me.AcdHlp)
        Me.AcdPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AcdPan.Location = New System.Drawing.Point(9, 19)
        Me.AcdPan.Name = "AcdPan"
        Me.AcdPan.Size = New System.Drawing.Size(662, 421)
        Me.AcdPan.TabIndex = 16
        '
        'AcdHlp
        '
        Me.AcdHlp.AllowWebBrowserDrop = False
        Me.AcdHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AcdHlp.Location = New System.Drawing.Point(0, 0)
        Me.AcdHlp.MinimumSize = New System.Drawing.Size(20, 20)
        Me.AcdHlp.Name = "AcdHlp"
        Me.AcdHlp.Size = New System.Drawing.Size(658, 417)
        Me.AcdHlp.TabIndex = 15
        Me.AcdHlp.WebBrowserShortcutsEnabled = False
        '
        'VarVal
        '
        Me.VarVal.AcceptsReturn = True
        Me.VarVal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VarVal.BackColor = System.Drawing.SystemColors.Window
        Me.VarVal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VarVal.Location = New System.Drawing.Point(3, 3)
        Me.VarVal.MaxLength = 0
        Me.VarVal.Name = "VarVal"
        Me.VarVal.Size = New System.Drawing.Size(138, 20)
        Me.VarVal.TabIndex = 0
        '
        'VarFrm
        '
        Me.VarFrm.Controls.Add(Me.VarLst)
        Me.VarFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VarFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.VarFrm.Location = New System.Drawing.Point(0, 0)
        Me.VarFrm.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.VarFrm.Name = "VarFrm"
        Me.VarFrm.Padding = New System.Windows.Forms.Padding(9, 6, 9, 9)
        Me.VarFrm.Size = New System.Drawing.Size(222, 341)
        Me.VarFrm.TabIndex = 26
        Me.VarFrm.TabStop = False
        Me.VarFrm.Text = "Variables"
        '
        'VarLst
        '
        Me.VarLst.BackColor = System.Drawing.SystemColors.Window
        Me.VarLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VarLst.Location = New System.Drawing.Point(9, 19)
        Me.VarLst.Name = "VarLst"
        Me.VarLst.Size = New System.Drawing.Size(204, 303)
        Me.VarLst.TabIndex = 10
        '
        'ValFrm
        '
        Me.ValFrm.Controls.Add(Me.ValLyo)
        Me.ValFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ValFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ValFrm.Location = New System.Drawing.Point(0, 344)
        Me.ValFrm.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.ValFrm.Name = "ValFrm"
        Me.ValFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.ValFrm.Size = New System.Drawing.Size(222, 48)
        Me.ValFrm.TabIndex = 27
        Me.ValFrm.TabStop = False
        Me.ValFrm.Text = "Value"
        '
        'ValLyo
        '
        Me.ValLyo.ColumnCount = 3
        Me.ValLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ValLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 33.0!))
        Me.ValLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 33.0!))
        Me.ValLyo.Controls.Add(Me.VarRes, 2, 0)
        Me.ValLyo.Controls.Add(Me.VarVal, 0, 0)
        Me.ValLyo.Controls.Add(Me.VarChg, 1, 0)
        Me.ValLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ValLyo.Location = New System.Drawing.Point(6, 16)
        Me.ValLyo.Name = "ValLyo"
        Me.ValLyo.RowCount = 1
        Me.ValLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ValLyo.Size = New System.Drawing.Size(210, 26)
        Me.ValLyo.TabIndex = 13
        '
        'VarChg
        '
        Me.VarChg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VarChg.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.VarChg.Font = New System.Drawing.Font("Wingdings", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.VarChg.Location = New System.Drawing.Point(147, 3)
        Me.VarChg.Name = "VarChg"
        Me.VarChg.Size = New System.Drawing.Size(27, 20)
        Me.VarChg.TabIndex = 1
        Me.VarChg.Text = "ü"
        Me.VarChg.UseVisualStyleBackColor = True
        '
        'OptFrm
        '
        Me.OptFrm.Controls.Add(Me.OptLyo)
        Me.OptFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OptFrm.Location = New System.Drawing.Point(0, 395)
        Me.OptFrm.Margin = New System.Windows.Forms.Padding(0)
        Me.OptFrm.Name = "OptFrm"
        Me.OptFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.OptFrm.Size = New System.Drawing.Size(222, 54)
        Me.OptFrm.TabIndex = 28
        Me.OptFrm.TabStop = False
        Me.OptFrm.Text = "Options"
        '
        'OptLyo
        '
        Me.OptLyo.ColumnCount = 3
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.OptLyo.Controls.Add(Me.VarLod, 0, 0)
        Me.OptLyo.Controls.Add(Me.VarPrt, 2, 0)
        Me.OptLyo.Controls.Add(Me.VarSav, 1, 0)
        Me.OptLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptLyo.Location = New System.Drawing.Point(6, 16)
        Me.OptLyo.Name = "OptLyo"
        Me.OptLyo.RowCount = 1
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OptLyo.Size = New System.Drawing.Size(210, 32)
        Me.OptLyo.TabIndex = 18
        '
        'VarLod
        '
        Me.VarLod.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VarLod.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.VarLod.Location = New System.Drawing.Point(3, 3)
        Me.VarLod.Name = "VarLod"
        Me.VarLod.Size = New System.Drawing.Size(64, 26)
        Me.VarLod.TabIndex = 4
        Me.VarLod.Text = "Load..."
        Me.VarLod.UseVisualStyleBackColor = True
        '
        'VarPrt
        '
        Me.VarPrt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VarPrt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.VarPrt.Location = New System.Drawing.Point(143, 3)
        Me.VarPrt.Name = "VarPrt"
        Me.VarPrt.Size = New System.Drawing.Size(64, 26)
        Me.VarPrt.TabIndex = 17
        Me.VarPrt.Text = "Print..."
        Me.VarPrt.UseVisualStyleBackColor = True
        '
        'VarSav
        '
        Me.VarSav.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VarSav.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.VarSav.Location = New System.Drawing.Point(73, 3)
        Me.VarSav.Name = "VarSav"
        Me.VarSav.Size = New System.Drawing.Size(64, 26)
        Me.VarSav.TabIndex = 5
        Me.VarSav.Text = "Save..."
        Me.VarSav.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 228.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.LftLyo, 0, 0)
        Me.FrmLyo.Controls.Add(Me.AcdFrm, 1, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(914, 493)
        Me.FrmLyo.TabIndex = 35
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.BtnLyo.ColumnCount = 3
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(327, 458)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(260, 32)
        Me.BtnLyo.TabIndex = 37
        '
        'Accept
        '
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
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(175, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(82, 26)
        Me.ShoHlp.TabIndex = 30
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'LftLyo
        '
        Me.LftLyo.ColumnCount = 1
        Me.LftLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LftLyo.Controls.Add(Me.VarFrm, 0, 0)
        Me.LftLyo.Controls.Add(Me.OptFrm, 0, 2)
        Me.LftLyo.Controls.Add(Me.ValFrm, 0, 1)
        Me.LftLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LftLyo.Location = New System.Drawing.Point(3, 3)
        Me.LftLyo.Name = "LftLyo"
        Me.LftLyo.RowCount = 3
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 51.0!))
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 54.0!))
        Me.LftLyo.Size = New System.Drawing.Size(222, 449)
        Me.LftLyo.TabIndex = 36
        '
        'VariableEdit
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(920, 496)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VariableEdit"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Variable Editor"
        Me.AcdFrm.ResumeLayout(False)
        Me.AcdPan.ResumeLayout(False)
        Me.VarFrm.ResumeLayout(False)
        Me.ValFrm.ResumeLayout(False)
        Me.ValLyo.ResumeLayout(False)
        Me.ValLyo.PerformLayout()
        Me.OptFrm.ResumeLayout(False)
        Me.OptLyo.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.BtnLyo.ResumeLayout(False)
        Me.LftLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents VarRes As System.Windows.Forms.Button
    Public WithEvents AcdFrm As System.Windows.Forms.GroupBox
    Public WithEvents VarVal As System.Windows.Forms.TextBox
    Public WithEvents VarFrm As System.Windows.Forms.GroupBox
    Public WithEvents VarLst As System.Windows.Forms.ListBox
    Public WithEvents ValFrm As System.Windows.Forms.GroupBox
    Public WithEvents VarChg As System.Windows.Forms.Button
    Public WithEvents OptFrm As System.Windows.Forms.GroupBox
    Public WithEvents VarPrt As System.Windows.Forms.Button
    Public WithEvents VarLod As System.Windows.Forms.Button
    Public WithEvents VarSav As System.Windows.Forms.Button
    Friend WithEvents AcdPan As System.Windows.Forms.Panel
    Friend WithEvents AcdHlp As System.Windows.Forms.WebBrowser
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LftLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents ValLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OptLyo As System.Windows.Forms.TableLayoutPanel

End Class

Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AnnEncrypt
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
        Me.ClsFrm = New System.Windows.Forms.GroupBox()
        Me.OptLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.DisTxt = New System.Windows.Forms.TextBox()
        Me.DisLab = New System.Windows.Forms.Label()
        Me.ConTxt = New System.Windows.Forms.TextBox()
        Me.ConLbl = New System.Windows.Forms.Label()
        Me.KeyLab = New System.Windows.Forms.Label()
        Me.KeyTxt = New System.Windows.Forms.TextBox()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Help = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ObjFrm = New System.Windows.Forms.GroupBox()
        Me.ObjSel = New System.Windows.Forms.Button()
        Me.ObjRes = New System.Windows.Forms.Label()
        Me.ClsFrm.SuspendLayout()
        Me.OptLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.ObjFrm.SuspendLayout()
        Me.SuspendLayout()
        '
        'ClsFrm
        '
        Me.ClsFrm.Controls.Add(Me.OptLyo)
        Me.ClsFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClsFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ClsFrm.Location = New System.Drawing.Point(3, 65)
        Me.ClsFrm.Name = "ClsFrm"
        Me.ClsFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.ClsFrm.Size = New System.Drawing.Size(251, 100)
        Me.ClsFrm.TabIndex = 28
        Me.ClsFrm.TabStop = False
        Me.ClsFrm.Text = "Parameters"
        '
        'OptLyo
        '
        Me.OptLyo.AutoSize = True
        Me.OptLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OptLyo.ColumnCount = 2
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OptLyo.Controls.Add(Me.DisTxt, 1, 2)
        Me.OptLyo.Controls.Add(Me.DisLab, 0, 2)
        Me.OptLyo.Controls.Add(Me.ConTxt, 1, 1)
        Me.OptLyo.Controls.Add(Me.ConLbl, 0, 1)
        Me.OptLyo.Controls.Add(Me.KeyLab, 0, 0)
        Me.OptLyo.Controls.Add(Me.KeyTxt, 1, 0)
        Me.OptLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptLyo.Location = New System.Drawing.Point(6, 16)
        Me.OptLyo.Name = "OptLyo"
        Me.OptLyo.RowCount = 3
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.Size = New System.Drawing.Size(239, 78)
        Me.OptLyo.TabIndex = 27
        '
        'DisTxt
        '
        Me.DisTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DisTxt.Location = New System.Drawing.Point(84, 55)
        Me.DisTxt.Name = "DisTxt"
        Me.DisTxt.Size = New System.Drawing.Size(152, 20)
        Me.DisTxt.TabIndex = 5
        '
        'DisLab
        '
        Me.DisLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DisLab.AutoSize = True
        Me.DisLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DisLab.Location = New System.Drawing.Point(10, 58)
        Me.DisLab.Name = "DisLab"
        Me.DisLab.Size = New System.Drawing.Size(68, 13)
        Me.DisLab.TabIndex = 4
        Me.DisLab.Text = "Display Text:"
        Me.DisLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ConTxt
        '
        Me.ConTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConTxt.Location = New System.Drawing.Point(84, 29)
        Me.ConTxt.Name = "ConTxt"
        Me.ConTxt.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.ConTxt.Size = New System.Drawing.Size(152, 20)
        Me.ConTxt.TabIndex = 3
        '
        'ConLbl
        '
        Me.ConLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ConLbl.AutoSize = True
        Me.ConLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ConLbl.Location = New System.Drawing.Point(12, 32)
        Me.ConLbl.Name = "ConLbl"
        Me.ConLbl.Size = New System.Drawing.Size(66, 13)
        Me.ConLbl.TabIndex = 2
        Me.ConLbl.Text = "Confirm Key:"
        Me.ConLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'KeyLab
        '
        Me.KeyLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.KeyLab.AutoSize = True
        Me.KeyLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.KeyLab.Location = New System.Drawing.Point(3, 6)
        Me.KeyLab.Name = "KeyLab"
        Me.KeyLab.Size = New System.Drawing.Size(75, 13)
        Me.KeyLab.TabIndex = 0
        Me.KeyLab.Text = "Encrytion Key:"
        Me.KeyLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'KeyTxt
        '
        Me.KeyTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KeyTxt.Location = New System.Drawing.Point(84, 3)
        Me.KeyTxt.Name = "KeyTxt"
        Me.KeyTxt.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.KeyTxt.Size = New System.Drawing.Size(152, 20)
        Me.KeyTxt.TabIndex = 1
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
        Me.BtnLyo.Location = New System.Drawing.Point(26, 171)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(205, 32)
        Me.BtnLyo.TabIndex = 33
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(62, 26)
        Me.Accept.TabIndex = 29
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(71, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(62, 26)
        Me.Cancel.TabIndex = 28
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Help
        '
        Me.Help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Help.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Help.Location = New System.Drawing.Point(139, 3)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(63, 26)
        Me.Help.TabIndex = 30
        Me.Help.Text = "Help"
        Me.Help.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.ClsFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.ObjFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(257, 206)
        Me.FrmLyo.TabIndex = 30
        '
        'ObjFrm
        '
        Me.ObjFrm.Controls.Add(Me.ObjSel)
        Me.ObjFrm.Controls.Add(Me.ObjRes)
        Me.ObjFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ObjFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ObjFrm.Location = New System.Drawing.Point(3, 3)
        Me.ObjFrm.Name = "ObjFrm"
        Me.ObjFrm.Size = New System.Drawing.Size(251, 56)
        Me.ObjFrm.TabIndex = 27
        Me.ObjFrm.TabStop = False
        Me.ObjFrm.Text = "Objects"
        '
        'ObjSel
        '
        Me.ObjSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ObjSel.Location = New System.Drawing.Point(10, 20)
        Me.ObjSel.Name = "ObjSel"
        Me.ObjSel.Size = New System.Drawing.Size(64, 25)
        Me.ObjSel.TabIndex = 0
        Me.ObjSel.Text = "< Select"
        Me.ObjSel.UseVisualStyleBackColor = True
        '
        'ObjRes
        '
        Me.ObjRes.AutoSize = True
        Me.ObjRes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ObjRes.Location = New System.Drawing.Point(78, 26)
        Me.ObjRes.Name = "ObjRes"
        Me.ObjRes.Size = New System.Drawing.Size(103, 13)
        Me.ObjRes.TabIndex = 1
        Me.ObjRes.Text = "(0) Objects Selected"
        '
        'AnnEncrypt
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(263, 212)
        Me.Controls.Add(Me.FrmLyo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AnnEncrypt"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Annotation Encryption"
        Me.ClsFrm.ResumeLayout(False)
        Me.ClsFrm.PerformLayout()
        Me.OptLyo.ResumeLayout(False)
        Me.OptLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ObjFrm.ResumeLayout(False)
        Me.ObjFrm.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents ClsFrm As GroupBox
    Friend WithEvents OptLyo As TableLayoutPanel
    Friend WithEvents BtnLyo As TableLayoutPanel
    Public WithEvents Accept As Button
    Public WithEvents Cancel As Button
    Public WithEvents Help As Button
    Friend WithEvents FrmLyo As TableLayoutPanel
    Public WithEvents ObjFrm As GroupBox
    Public WithEvents ObjSel As Button
    Public WithEvents ObjRes As Label
    Friend WithEvents KeyLab As Label
    Friend WithEvents KeyTxt As TextBox
    Friend WithEvents ConTxt As TextBox
    Friend WithEvents ConLbl As Label
    Friend WithEvents DisTxt As TextBox
    Friend WithEvents DisLab As Label
End Class

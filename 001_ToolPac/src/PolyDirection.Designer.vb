<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolyDirection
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
        Me.ClsFrm = New System.Windows.Forms.GroupBox()
        Me.OptLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ClsNon = New System.Windows.Forms.RadioButton()
        Me.ClsCtr = New System.Windows.Forms.RadioButton()
        Me.ClsClk = New System.Windows.Forms.RadioButton()
        Me.ObjRes = New System.Windows.Forms.Label()
        Me.ObjSel = New System.Windows.Forms.Button()
        Me.ObjFrm = New System.Windows.Forms.GroupBox()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.OpnFrm = New System.Windows.Forms.GroupBox()
        Me.OpnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.OpnNon = New System.Windows.Forms.RadioButton()
        Me.OpnDnh = New System.Windows.Forms.RadioButton()
        Me.OpnUph = New System.Windows.Forms.RadioButton()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Help = New System.Windows.Forms.Button()
        Me.ClsFrm.SuspendLayout()
        Me.OptLyo.SuspendLayout()
        Me.ObjFrm.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.OpnFrm.SuspendLayout()
        Me.OpnLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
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
        Me.ClsFrm.Size = New System.Drawing.Size(205, 88)
        Me.ClsFrm.TabIndex = 28
        Me.ClsFrm.TabStop = False
        Me.ClsFrm.Text = "Closed Polylines"
        '
        'OptLyo
        '
        Me.OptLyo.AutoSize = True
        Me.OptLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OptLyo.ColumnCount = 1
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OptLyo.Controls.Add(Me.ClsNon, 0, 2)
        Me.OptLyo.Controls.Add(Me.ClsCtr, 0, 1)
        Me.OptLyo.Controls.Add(Me.ClsClk, 0, 0)
        Me.OptLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptLyo.Location = New System.Drawing.Point(6, 16)
        Me.OptLyo.Name = "OptLyo"
        Me.OptLyo.RowCount = 3
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.OptLyo.Size = New System.Drawing.Size(193, 66)
        Me.OptLyo.TabIndex = 27
        '
        'ClsNon
        '
        Me.ClsNon.AutoSize = True
        Me.ClsNon.Checked = True
        Me.ClsNon.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ClsNon.Location = New System.Drawing.Point(3, 46)
        Me.ClsNon.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ClsNon.Name = "ClsNon"
        Me.ClsNon.Size = New System.Drawing.Size(85, 18)
        Me.ClsNon.TabIndex = 16
        Me.ClsNon.TabStop = True
        Me.ClsNon.Text = "No Change"
        Me.ClsNon.UseVisualStyleBackColor = True
        '
        'ClsCtr
        '
        Me.ClsCtr.AutoSize = True
        Me.ClsCtr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ClsCtr.Location = New System.Drawing.Point(3, 24)
        Me.ClsCtr.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ClsCtr.Name = "ClsCtr"
        Me.ClsCtr.Size = New System.Drawing.Size(135, 18)
        Me.ClsCtr.TabIndex = 15
        Me.ClsCtr.Text = "Set CounterClockwise"
        Me.ClsCtr.UseVisualStyleBackColor = True
        '
        'ClsClk
        '
        Me.ClsClk.AutoSize = True
        Me.ClsClk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ClsClk.Location = New System.Drawing.Point(3, 2)
        Me.ClsClk.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ClsClk.Name = "ClsClk"
        Me.ClsClk.Size = New System.Drawing.Size(98, 18)
        Me.ClsClk.TabIndex = 14
        Me.ClsClk.Text = "Set Clockwise"
        Me.ClsClk.UseVisualStyleBackColor = True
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
        'ObjFrm
        '
        Me.ObjFrm.Controls.Add(Me.ObjSel)
        Me.ObjFrm.Controls.Add(Me.ObjRes)
        Me.ObjFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ObjFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ObjFrm.Location = New System.Drawing.Point(3, 3)
        Me.ObjFrm.Name = "ObjFrm"
        Me.ObjFrm.Size = New System.Drawing.Size(205, 56)
        Me.ObjFrm.TabIndex = 27
        Me.ObjFrm.TabStop = False
        Me.ObjFrm.Text = "Objects"
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.OpnFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 3)
        Me.FrmLyo.Controls.Add(Me.ClsFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.ObjFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 5
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(211, 286)
        Me.FrmLyo.TabIndex = 29
        '
        'OpnFrm
        '
        Me.OpnFrm.Controls.Add(Me.OpnLyo)
        Me.OpnFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OpnFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OpnFrm.Location = New System.Drawing.Point(3, 159)
        Me.OpnFrm.Name = "OpnFrm"
        Me.OpnFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.OpnFrm.Size = New System.Drawing.Size(205, 88)
        Me.OpnFrm.TabIndex = 34
        Me.OpnFrm.TabStop = False
        Me.OpnFrm.Text = "Open (3D) Polylines"
        '
        'OpnLyo
        '
        Me.OpnLyo.AutoSize = True
        Me.OpnLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OpnLyo.ColumnCount = 1
        Me.OpnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OpnLyo.Controls.Add(Me.OpnNon, 0, 2)
        Me.OpnLyo.Controls.Add(Me.OpnDnh, 0, 1)
        Me.OpnLyo.Controls.Add(Me.OpnUph, 0, 0)
        Me.OpnLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OpnLyo.Location = New System.Drawing.Point(6, 16)
        Me.OpnLyo.Name = "OpnLyo"
        Me.OpnLyo.RowCount = 3
        Me.OpnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OpnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OpnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OpnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.OpnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.OpnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.OpnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.OpnLyo.Size = New System.Drawing.Size(193, 66)
        Me.OpnLyo.TabIndex = 27
        '
        'OpnNon
        '
        Me.OpnNon.AutoSize = True
        Me.OpnNon.Checked = True
        Me.OpnNon.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OpnNon.Location = New System.Drawing.Point(3, 46)
        Me.OpnNon.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.OpnNon.Name = "OpnNon"
        Me.OpnNon.Size = New System.Drawing.Size(85, 18)
        Me.OpnNon.TabIndex = 16
        Me.OpnNon.TabStop = True
        Me.OpnNon.Text = "No Change"
        Me.OpnNon.UseVisualStyleBackColor = True
        '
        'OpnDnh
        '
        Me.OpnDnh.AutoSize = True
        Me.OpnDnh.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OpnDnh.Location = New System.Drawing.Point(3, 24)
        Me.OpnDnh.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.OpnDnh.Name = "OpnDnh"
        Me.OpnDnh.Size = New System.Drawing.Size(90, 18)
        Me.OpnDnh.TabIndex = 15
        Me.OpnDnh.Text = "Set Downhill"
        Me.OpnDnh.UseVisualStyleBackColor = True
        '
        'OpnUph
        '
        Me.OpnUph.AutoSize = True
        Me.OpnUph.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OpnUph.Location = New System.Drawing.Point(3, 2)
        Me.OpnUph.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.OpnUph.Name = "OpnUph"
        Me.OpnUph.Size = New System.Drawing.Size(76, 18)
        Me.OpnUph.TabIndex = 14
        Me.OpnUph.Text = "Set Uphill"
        Me.OpnUph.UseVisualStyleBackColor = True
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
        Me.BtnLyo.Location = New System.Drawing.Point(3, 253)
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
        'PolyDirection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(217, 292)
        Me.Controls.Add(Me.FrmLyo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PolyDirection"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Polyline Set Direction"
        Me.ClsFrm.ResumeLayout(False)
        Me.ClsFrm.PerformLayout()
        Me.OptLyo.ResumeLayout(False)
        Me.OptLyo.PerformLayout()
        Me.ObjFrm.ResumeLayout(False)
        Me.ObjFrm.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.OpnFrm.ResumeLayout(False)
        Me.OpnFrm.PerformLayout()
        Me.OpnLyo.ResumeLayout(False)
        Me.OpnLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents ClsFrm As GroupBox
    Friend WithEvents OptLyo As TableLayoutPanel
    Public WithEvents ObjRes As Label
    Public WithEvents ObjSel As Button
    Public WithEvents ObjFrm As GroupBox
    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents BtnLyo As TableLayoutPanel
    Public WithEvents Accept As Button
    Public WithEvents Cancel As Button
    Public WithEvents Help As Button
    Friend WithEvents ClsNon As RadioButton
    Friend WithEvents ClsCtr As RadioButton
    Friend WithEvents ClsClk As RadioButton
    Public WithEvents OpnFrm As GroupBox
    Friend WithEvents OpnLyo As TableLayoutPanel
    Friend WithEvents OpnNon As RadioButton
    Friend WithEvents OpnDnh As RadioButton
    Friend WithEvents OpnUph As RadioButton
End Class

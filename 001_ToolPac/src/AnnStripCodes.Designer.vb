<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AnnStripCodes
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
        Me.FntCod = New System.Windows.Forms.CheckBox()
        Me.UndCod = New System.Windows.Forms.CheckBox()
        Me.OvrCod = New System.Windows.Forms.CheckBox()
        Me.Accept = New System.Windows.Forms.Button()
        Me.OblCod = New System.Windows.Forms.CheckBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.ObjSel = New System.Windows.Forms.Button()
        Me.ObjRes = New System.Windows.Forms.Label()
        Me.ParCod = New System.Windows.Forms.CheckBox()
        Me.ColCod = New System.Windows.Forms.CheckBox()
        Me.TrkCod = New System.Windows.Forms.CheckBox()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.WidCod = New System.Windows.Forms.CheckBox()
        Me.HgtCod = New System.Windows.Forms.CheckBox()
        Me.TabCod = New System.Windows.Forms.CheckBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.OptLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.AliVal = New System.Windows.Forms.CheckBox()
        Me.LinFed = New System.Windows.Forms.CheckBox()
        Me.NonBrk = New System.Windows.Forms.CheckBox()
        Me.StaCod = New System.Windows.Forms.CheckBox()
        Me.Help = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.OptLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'FntCod
        '
        Me.FntCod.AutoSize = True
        Me.FntCod.Checked = True
        Me.FntCod.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FntCod.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FntCod.Location = New System.Drawing.Point(3, 51)
        Me.FntCod.Name = "FntCod"
        Me.FntCod.Size = New System.Drawing.Size(86, 18)
        Me.FntCod.TabIndex = 3
        Me.FntCod.Text = "Font Codes"
        Me.FntCod.UseVisualStyleBackColor = True
        '
        'UndCod
        '
        Me.UndCod.AutoSize = True
        Me.UndCod.Checked = True
        Me.UndCod.CheckState = System.Windows.Forms.CheckState.Checked
        Me.UndCod.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UndCod.Location = New System.Drawing.Point(140, 123)
        Me.UndCod.Name = "UndCod"
        Me.UndCod.Size = New System.Drawing.Size(110, 18)
        Me.UndCod.TabIndex = 4
        Me.UndCod.Text = "Underline Codes"
        Me.UndCod.UseVisualStyleBackColor = True
        '
        'OvrCod
        '
        Me.OvrCod.AutoSize = True
        Me.OvrCod.Checked = True
        Me.OvrCod.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OvrCod.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OvrCod.Location = New System.Drawing.Point(140, 3)
        Me.OvrCod.Name = "OvrCod"
        Me.OvrCod.Size = New System.Drawing.Size(104, 18)
        Me.OvrCod.TabIndex = 5
        Me.OvrCod.Text = "Overline Codes"
        Me.OvrCod.UseVisualStyleBackColor = True
        '
        'Accept
        '
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(49, 263)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(66, 28)
        Me.Accept.TabIndex = 25
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'OblCod
        '
        Me.OblCod.AutoSize = True
        Me.OblCod.Checked = True
        Me.OblCod.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OblCod.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OblCod.Location = New System.Drawing.Point(3, 147)
        Me.OblCod.Name = "OblCod"
        Me.OblCod.Size = New System.Drawing.Size(109, 17)
        Me.OblCod.TabIndex = 6
        Me.OblCod.Text = "Obliquing Codes"
        Me.OblCod.UseVisualStyleBackColor = True
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.ObjSel)
        Me.Frame1.Controls.Add(Me.ObjRes)
        Me.Frame1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame1.Location = New System.Drawing.Point(6, 6)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(287, 56)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Objects"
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
        'ParCod
        '
        Me.ParCod.AutoSize = True
        Me.ParCod.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ParCod.Location = New System.Drawing.Point(140, 27)
        Me.ParCod.Name = "ParCod"
        Me.ParCod.Size = New System.Drawing.Size(114, 18)
        Me.ParCod.TabIndex = 9
        Me.ParCod.Text = "Paragraph Codes"
        Me.ParCod.UseVisualStyleBackColor = True
        '
        'ColCod
        '
        Me.ColCod.AutoSize = True
        Me.ColCod.Checked = True
        Me.ColCod.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ColCod.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ColCod.Location = New System.Drawing.Point(3, 27)
        Me.ColCod.Name = "ColCod"
        Me.ColCod.Size = New System.Drawing.Size(89, 18)
        Me.ColCod.TabIndex = 2
        Me.ColCod.Text = "Color Codes"
        Me.ColCod.UseVisualStyleBackColor = True
        '
        'TrkCod
        '
        Me.TrkCod.AutoSize = True
        Me.TrkCod.Checked = True
        Me.TrkCod.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TrkCod.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TrkCod.Location = New System.Drawing.Point(140, 99)
        Me.TrkCod.Name = "TrkCod"
        Me.TrkCod.Size = New System.Drawing.Size(107, 18)
        Me.TrkCod.TabIndex = 7
        Me.TrkCod.Text = "Tracking Codes"
        Me.TrkCod.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(121, 263)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(66, 28)
        Me.Cancel.TabIndex = 22
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'WidCod
        '
        Me.WidCod.AutoSize = True
        Me.WidCod.Checked = True
        Me.WidCod.CheckState = System.Windows.Forms.CheckState.Checked
        Me.WidCod.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.WidCod.Location = New System.Drawing.Point(140, 147)
        Me.WidCod.Name = "WidCod"
        Me.WidCod.Size = New System.Drawing.Size(126, 17)
        Me.WidCod.TabIndex = 8
        Me.WidCod.Text = "Width Factor Codes"
        Me.WidCod.UseVisualStyleBackColor = True
        '
        'HgtCod
        '
        Me.HgtCod.AutoSize = True
        Me.HgtCod.Checked = True
        Me.HgtCod.CheckState = System.Windows.Forms.CheckState.Checked
        Me.HgtCod.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HgtCod.Location = New System.Drawing.Point(3, 75)
        Me.HgtCod.Name = "HgtCod"
        Me.HgtCod.Size = New System.Drawing.Size(96, 18)
        Me.HgtCod.TabIndex = 1
        Me.HgtCod.Text = "Height Codes"
        Me.HgtCod.UseVisualStyleBackColor = True
        '
        'TabCod
        '
        Me.TabCod.AutoSize = True
        Me.TabCod.Checked = True
        Me.TabCod.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TabCod.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TabCod.Location = New System.Drawing.Point(140, 75)
        Me.TabCod.Name = "TabCod"
        Me.TabCod.Size = New System.Drawing.Size(84, 18)
        Me.TabCod.TabIndex = 0
        Me.TabCod.Text = "Tab Codes"
        Me.TabCod.UseVisualStyleBackColor = True
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.OptLyo)
        Me.Frame2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame2.Location = New System.Drawing.Point(6, 68)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.Frame2.Size = New System.Drawing.Size(287, 189)
        Me.Frame2.TabIndex = 1
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Options"
        '
        'OptLyo
        '
        Me.OptLyo.ColumnCount = 2
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.OptLyo.Controls.Add(Me.AliVal, 0, 0)
        Me.OptLyo.Controls.Add(Me.ColCod, 0, 1)
        Me.OptLyo.Controls.Add(Me.FntCod, 0, 2)
        Me.OptLyo.Controls.Add(Me.HgtCod, 0, 3)
        Me.OptLyo.Controls.Add(Me.LinFed, 0, 4)
        Me.OptLyo.Controls.Add(Me.NonBrk, 0, 5)
        Me.OptLyo.Controls.Add(Me.OvrCod, 1, 0)
        Me.OptLyo.Controls.Add(Me.OblCod, 0, 6)
        Me.OptLyo.Controls.Add(Me.ParCod, 1, 1)
        Me.OptLyo.Controls.Add(Me.StaCod, 1, 2)
        Me.OptLyo.Controls.Add(Me.TabCod, 1, 3)
        Me.OptLyo.Controls.Add(Me.TrkCod, 1, 4)
        Me.OptLyo.Controls.Add(Me.UndCod, 1, 5)
        Me.OptLyo.Controls.Add(Me.WidCod, 1, 6)
        Me.OptLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptLyo.Location = New System.Drawing.Point(6, 16)
        Me.OptLyo.Name = "OptLyo"
        Me.OptLyo.RowCount = 7
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.OptLyo.Size = New System.Drawing.Size(275, 167)
        Me.OptLyo.TabIndex = 27
        '
        'AliVal
        '
        Me.AliVal.AutoSize = True
        Me.AliVal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AliVal.Location = New System.Drawing.Point(3, 3)
        Me.AliVal.Name = "AliVal"
        Me.AliVal.Size = New System.Drawing.Size(111, 18)
        Me.AliVal.TabIndex = 12
        Me.AliVal.Text = "Alignment Codes"
        Me.AliVal.UseVisualStyleBackColor = True
        '
        'LinFed
        '
        Me.LinFed.AutoSize = True
        Me.LinFed.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LinFed.Location = New System.Drawing.Point(3, 99)
        Me.LinFed.Name = "LinFed"
        Me.LinFed.Size = New System.Drawing.Size(106, 18)
        Me.LinFed.TabIndex = 11
        Me.LinFed.Text = "Linefeed Codes"
        Me.LinFed.UseVisualStyleBackColor = True
        '
        'NonBrk
        '
        Me.NonBrk.AutoSize = True
        Me.NonBrk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.NonBrk.Location = New System.Drawing.Point(3, 123)
        Me.NonBrk.Name = "NonBrk"
        Me.NonBrk.Size = New System.Drawing.Size(127, 18)
        Me.NonBrk.TabIndex = 10
        Me.NonBrk.Text = "Nonbreaking Space"
        Me.NonBrk.UseVisualStyleBackColor = True
        '
        'StaCod
        '
        Me.StaCod.AutoSize = True
        Me.StaCod.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.StaCod.Location = New System.Drawing.Point(140, 51)
        Me.StaCod.Name = "StaCod"
        Me.StaCod.Size = New System.Drawing.Size(107, 18)
        Me.StaCod.TabIndex = 13
        Me.StaCod.Text = "Stacking Codes"
        Me.StaCod.UseVisualStyleBackColor = True
        '
        'Help
        '
        Me.Help.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Help.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Help.Location = New System.Drawing.Point(193, 263)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(66, 28)
        Me.Help.TabIndex = 26
        Me.Help.Text = "Help ..."
        Me.Help.UseVisualStyleBackColor = True
        '
        'AnnStripCodes
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(302, 298)
        Me.Controls.Add(Me.Accept)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Help)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AnnStripCodes"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Annotation Strip Coding"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.OptLyo.ResumeLayout(False)
        Me.OptLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents FntCod As CheckBox
    Public WithEvents UndCod As CheckBox
    Public WithEvents OvrCod As CheckBox
    Public WithEvents Accept As Button
    Public WithEvents OblCod As CheckBox
    Public WithEvents Frame1 As GroupBox
    Public WithEvents ObjSel As Button
    Public WithEvents ObjRes As Label
    Public WithEvents ParCod As CheckBox
    Public WithEvents ColCod As CheckBox
    Public WithEvents TrkCod As CheckBox
    Public WithEvents Cancel As Button
    Public WithEvents WidCod As CheckBox
    Public WithEvents HgtCod As CheckBox
    Public WithEvents TabCod As CheckBox
    Public WithEvents Frame2 As GroupBox
    Public WithEvents Help As Button
    Public WithEvents NonBrk As CheckBox
    Friend WithEvents OptLyo As TableLayoutPanel
    Public WithEvents LinFed As CheckBox
    Public WithEvents AliVal As CheckBox
    Public WithEvents StaCod As CheckBox
End Class

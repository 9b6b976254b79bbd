<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnnStyleMerge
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
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.SrcFrm = New System.Windows.Forms.GroupBox()
        Me.SrcLst = New System.Windows.Forms.ListBox()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ObjFrm = New System.Windows.Forms.GroupBox()
        Me.PurSty = New System.Windows.Forms.CheckBox()
        Me.StyLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TarFrm = New System.Windows.Forms.GroupBox()
        Me.TarLst = New System.Windows.Forms.ListBox()
        Me.BtnLyo.SuspendLayout()
        Me.SrcFrm.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.ObjFrm.SuspendLayout()
        Me.StyLyo.SuspendLayout()
        Me.TarFrm.SuspendLayout()
        Me.SuspendLayout()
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
        Me.BtnLyo.Location = New System.Drawing.Point(46, 326)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(232, 35)
        Me.BtnLyo.TabIndex = 99
        '
        'Accept
        '
        Me.Accept.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(71, 29)
        Me.Accept.TabIndex = 3
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(80, 3)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(71, 29)
        Me.Cancel.TabIndex = 4
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(157, 3)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(72, 29)
        Me.ShoHlp.TabIndex = 5
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'SrcFrm
        '
        Me.SrcFrm.Controls.Add(Me.SrcLst)
        Me.SrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrcFrm.Location = New System.Drawing.Point(3, 3)
        Me.SrcFrm.Name = "SrcFrm"
        Me.SrcFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.SrcFrm.Size = New System.Drawing.Size(156, 266)
        Me.SrcFrm.TabIndex = 64
        Me.SrcFrm.TabStop = False
        Me.SrcFrm.Text = "Source Styles"
        '
        'SrcLst
        '
        Me.SrcLst.BackColor = System.Drawing.SystemColors.Window
        Me.SrcLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcLst.Location = New System.Drawing.Point(6, 19)
        Me.SrcLst.Name = "SrcLst"
        Me.SrcLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.SrcLst.Size = New System.Drawing.Size(144, 238)
        Me.SrcLst.Sorted = True
        Me.SrcLst.TabIndex = 0
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.ObjFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.StyLyo, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 51.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(324, 364)
        Me.FrmLyo.TabIndex = 100
        '
        'ObjFrm
        '
        Me.ObjFrm.AutoSize = True
        Me.ObjFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ObjFrm.Controls.Add(Me.PurSty)
        Me.ObjFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ObjFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ObjFrm.Location = New System.Drawing.Point(3, 275)
        Me.ObjFrm.Name = "ObjFrm"
        Me.ObjFrm.Size = New System.Drawing.Size(318, 45)
        Me.ObjFrm.TabIndex = 62
        Me.ObjFrm.TabStop = False
        Me.ObjFrm.Text = "Options"
        '
        'PurSty
        '
        Me.PurSty.AutoSize = True
        Me.PurSty.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PurSty.Location = New System.Drawing.Point(9, 19)
        Me.PurSty.Name = "PurSty"
        Me.PurSty.Size = New System.Drawing.Size(219, 18)
        Me.PurSty.TabIndex = 0
        Me.PurSty.Text = "Purge Source Styles After Consolidation"
        Me.PurSty.UseVisualStyleBackColor = True
        '
        'StyLyo
        '
        Me.StyLyo.ColumnCount = 2
        Me.StyLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.StyLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.StyLyo.Controls.Add(Me.TarFrm, 1, 0)
        Me.StyLyo.Controls.Add(Me.SrcFrm, 0, 0)
        Me.StyLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StyLyo.Location = New System.Drawing.Point(0, 0)
        Me.StyLyo.Margin = New System.Windows.Forms.Padding(0)
        Me.StyLyo.Name = "StyLyo"
        Me.StyLyo.RowCount = 1
        Me.StyLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.StyLyo.Size = New System.Drawing.Size(324, 272)
        Me.StyLyo.TabIndex = 65
        '
        'TarFrm
        '
        Me.TarFrm.Controls.Add(Me.TarLst)
        Me.TarFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TarFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TarFrm.Location = New System.Drawing.Point(165, 3)
        Me.TarFrm.Name = "TarFrm"
        Me.TarFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.TarFrm.Size = New System.Drawing.Size(156, 266)
        Me.TarFrm.TabIndex = 65
        Me.TarFrm.TabStop = False
        Me.TarFrm.Text = "Target Style"
        '
        'TarLst
        '
        Me.TarLst.BackColor = System.Drawing.SystemColors.Window
        Me.TarLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TarLst.Location = New System.Drawing.Point(6, 19)
        Me.TarLst.Name = "TarLst"
        Me.TarLst.Size = New System.Drawing.Size(144, 238)
        Me.TarLst.Sorted = True
        Me.TarLst.TabIndex = 0
        '
        'AnnStyleMerge
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(330, 370)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(275, 275)
        Me.Name = "AnnStyleMerge"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Annotation Style Merge"
        Me.BtnLyo.ResumeLayout(False)
        Me.SrcFrm.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ObjFrm.ResumeLayout(False)
        Me.ObjFrm.PerformLayout()
        Me.StyLyo.ResumeLayout(False)
        Me.TarFrm.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents SrcFrm As System.Windows.Forms.GroupBox
    Public WithEvents SrcLst As System.Windows.Forms.ListBox
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents ObjFrm As System.Windows.Forms.GroupBox
    Friend WithEvents StyLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TarFrm As System.Windows.Forms.GroupBox
    Public WithEvents TarLst As System.Windows.Forms.ListBox
    Friend WithEvents PurSty As System.Windows.Forms.CheckBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolyFillet3D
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
		Me.Cancel = New System.Windows.Forms.Button()
		Me.OptFrm = New System.Windows.Forms.GroupBox()
		Me.OptLyo = New System.Windows.Forms.TableLayoutPanel()
		Me.TarSeg = New System.Windows.Forms.TextBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.CnvArc = New System.Windows.Forms.CheckBox()
		Me.FilRad = New System.Windows.Forms.TextBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.ObjRes = New System.Windows.Forms.Label()
		Me.Help = New System.Windows.Forms.Button()
		Me.ObjSel = New System.Windows.Forms.Button()
		Me.Accept = New System.Windows.Forms.Button()
		Me.ObjFrm = New System.Windows.Forms.GroupBox()
		Me.OptFrm.SuspendLayout()
		Me.OptLyo.SuspendLayout()
		Me.ObjFrm.SuspendLayout()
		Me.SuspendLayout()
		'
		'Cancel
		'
		Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Cancel.Location = New System.Drawing.Point(87, 178)
		Me.Cancel.Name = "Cancel"
		Me.Cancel.Size = New System.Drawing.Size(60, 28)
		Me.Cancel.TabIndex = 29
		Me.Cancel.Text = "Cancel"
		Me.Cancel.UseVisualStyleBackColor = True
		'
		'OptFrm
		'
		Me.OptFrm.Controls.Add(Me.OptLyo)
		Me.OptFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.OptFrm.Location = New System.Drawing.Point(6, 68)
		Me.OptFrm.Name = "OptFrm"
		Me.OptFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
		Me.OptFrm.Size = New System.Drawing.Size(220, 104)
		Me.OptFrm.TabIndex = 28
		Me.OptFrm.TabStop = False
		Me.OptFrm.Text = "Options"
		'
		'OptLyo
		'
		Me.OptLyo.ColumnCount = 2
		Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
		Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.OptLyo.Controls.Add(Me.TarSeg, 1, 1)
		Me.OptLyo.Controls.Add(Me.Label2, 0, 1)
		Me.OptLyo.Controls.Add(Me.CnvArc, 0, 0)
		Me.OptLyo.Controls.Add(Me.FilRad, 1, 2)
		Me.OptLyo.Controls.Add(Me.Label1, 0, 2)
		Me.OptLyo.Dock = System.Windows.Forms.DockStyle.Fill
		Me.OptLyo.Location = New System.Drawing.Point(6, 16)
		Me.OptLyo.Name = "OptLyo"
		Me.OptLyo.RowCount = 4
		Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
		Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
		Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
		Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.OptLyo.Size = New System.Drawing.Size(208, 82)
		Me.OptLyo.TabIndex = 0
		'
		'TarSeg
		'
		Me.TarSeg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TarSeg.Location = New System.Drawing.Point(95, 27)
		Me.TarSeg.Name = "TarSeg"
		Me.TarSeg.Size = New System.Drawing.Size(110, 20)
		Me.TarSeg.TabIndex = 3
		'
		'Label2
		'
		Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
		Me.Label2.AutoSize = True
		Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label2.Location = New System.Drawing.Point(3, 30)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(86, 13)
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "Target Segment:"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'CnvArc
		'
		Me.CnvArc.AutoSize = True
		Me.OptLyo.SetColumnSpan(Me.CnvArc, 2)
		Me.CnvArc.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.CnvArc.Location = New System.Drawing.Point(3, 3)
		Me.CnvArc.Name = "CnvArc"
		Me.CnvArc.Size = New System.Drawing.Size(141, 18)
		Me.CnvArc.TabIndex = 4
		Me.CnvArc.Text = "Convert Arcs to Chords"
		Me.CnvArc.UseVisualStyleBackColor = True
		'
		'FilRad
		'
		Me.FilRad.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.FilRad.Location = New System.Drawing.Point(95, 53)
		Me.FilRad.Name = "FilRad"
		Me.FilRad.Size = New System.Drawing.Size(110, 20)
		Me.FilRad.TabIndex = 1
		'
		'Label1
		'
		Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
		Me.Label1.AutoSize = True
		Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label1.Location = New System.Drawing.Point(22, 56)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(67, 13)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Fillet Radius:"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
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
		'Help
		'
		Me.Help.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Help.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Help.Location = New System.Drawing.Point(153, 178)
		Me.Help.Name = "Help"
		Me.Help.Size = New System.Drawing.Size(60, 28)
		Me.Help.TabIndex = 31
		Me.Help.Text = "Help ..."
		Me.Help.UseVisualStyleBackColor = True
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
		'Accept
		'
		Me.Accept.Enabled = False
		Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Accept.Location = New System.Drawing.Point(21, 178)
		Me.Accept.Name = "Accept"
		Me.Accept.Size = New System.Drawing.Size(60, 28)
		Me.Accept.TabIndex = 30
		Me.Accept.Text = "OK"
		Me.Accept.UseVisualStyleBackColor = True
		'
		'ObjFrm
		'
		Me.ObjFrm.Controls.Add(Me.ObjSel)
		Me.ObjFrm.Controls.Add(Me.ObjRes)
		Me.ObjFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.ObjFrm.Location = New System.Drawing.Point(6, 6)
		Me.ObjFrm.Name = "ObjFrm"
		Me.ObjFrm.Size = New System.Drawing.Size(220, 56)
		Me.ObjFrm.TabIndex = 27
		Me.ObjFrm.TabStop = False
		Me.ObjFrm.Text = "Objects"
		'
		'PolyFillet3D
		'
		Me.AcceptButton = Me.Accept
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.Cancel
		Me.ClientSize = New System.Drawing.Size(234, 215)
		Me.Controls.Add(Me.Cancel)
		Me.Controls.Add(Me.OptFrm)
		Me.Controls.Add(Me.Help)
		Me.Controls.Add(Me.Accept)
		Me.Controls.Add(Me.ObjFrm)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "PolyFillet3D"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "ToolPac 3dPolyline Fillet"
		Me.OptFrm.ResumeLayout(False)
		Me.OptLyo.ResumeLayout(False)
		Me.OptLyo.PerformLayout()
		Me.ObjFrm.ResumeLayout(False)
		Me.ObjFrm.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents Cancel As System.Windows.Forms.Button
	Public WithEvents OptFrm As System.Windows.Forms.GroupBox
	Public WithEvents ObjRes As System.Windows.Forms.Label
	Public WithEvents Help As System.Windows.Forms.Button
	Public WithEvents ObjSel As System.Windows.Forms.Button
	Public WithEvents Accept As System.Windows.Forms.Button
	Public WithEvents ObjFrm As System.Windows.Forms.GroupBox
	Friend WithEvents OptLyo As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents FilRad As System.Windows.Forms.TextBox
	Friend WithEvents TarSeg As System.Windows.Forms.TextBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CnvArc As System.Windows.Forms.CheckBox
End Class

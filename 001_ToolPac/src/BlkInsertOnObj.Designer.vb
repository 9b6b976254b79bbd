<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BlkInsertOnObj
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
        Me.ObjFrm = New System.Windows.Forms.GroupBox()
        Me.ObjLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ObjRes = New System.Windows.Forms.Label()
        Me.ObjSel = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.HorScl = New System.Windows.Forms.TextBox()
        Me.FilDot = New System.Windows.Forms.CheckBox()
        Me.VerScl = New System.Windows.Forms.TextBox()
        Me.FacLab = New System.Windows.Forms.Label()
        Me.RotAng = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ColLab = New System.Windows.Forms.Label()
        Me.LayCur = New System.Windows.Forms.RadioButton()
        Me.LayObj = New System.Windows.Forms.RadioButton()
        Me.PntFrm = New System.Windows.Forms.GroupBox()
        Me.PntLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.InsBlk = New System.Windows.Forms.RadioButton()
        Me.InsPnt = New System.Windows.Forms.RadioButton()
        Me.BlkPan = New System.Windows.Forms.Panel()
        Me.BlkLst = New System.Windows.Forms.ListBox()
        Me.BtnLyo.SuspendLayout()
        Me.ObjFrm.SuspendLayout()
        Me.ObjLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.PntFrm.SuspendLayout()
        Me.PntLyo.SuspendLayout()
        Me.BlkPan.SuspendLayout()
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
        Me.BtnLyo.Location = New System.Drawing.Point(28, 371)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(203, 35)
        Me.BtnLyo.TabIndex = 61
        '
        'Accept
        '
        Me.Accept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(61, 29)
        Me.Accept.TabIndex = 3
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(70, 3)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(61, 29)
        Me.Cancel.TabIndex = 4
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(137, 3)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(63, 29)
        Me.ShoHlp.TabIndex = 5
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'ObjFrm
        '
        Me.ObjFrm.Controls.Add(Me.ObjLyo)
        Me.ObjFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ObjFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ObjFrm.Location = New System.Drawing.Point(3, 3)
        Me.ObjFrm.Name = "ObjFrm"
        Me.ObjFrm.Size = New System.Drawing.Size(253, 50)
        Me.ObjFrm.TabIndex = 62
        Me.ObjFrm.TabStop = False
        Me.ObjFrm.Text = "Process Objects"
        '
        'ObjLyo
        '
        Me.ObjLyo.AutoSize = True
        Me.ObjLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ObjLyo.ColumnCount = 2
        Me.ObjLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ObjLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ObjLyo.Controls.Add(Me.ObjRes, 1, 0)
        Me.ObjLyo.Controls.Add(Me.ObjSel, 0, 0)
        Me.ObjLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ObjLyo.Location = New System.Drawing.Point(3, 16)
        Me.ObjLyo.Name = "ObjLyo"
        Me.ObjLyo.RowCount = 1
        Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ObjLyo.Size = New System.Drawing.Size(247, 31)
        Me.ObjLyo.TabIndex = 64
        '
        'ObjRes
        '
        Me.ObjRes.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ObjRes.AutoSize = True
        Me.ObjRes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ObjRes.Location = New System.Drawing.Point(73, 9)
        Me.ObjRes.Name = "ObjRes"
        Me.ObjRes.Size = New System.Drawing.Size(103, 13)
        Me.ObjRes.TabIndex = 99
        Me.ObjRes.Text = "(0) Objects Selected"
        Me.ObjRes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ObjSel
        '
        Me.ObjSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ObjSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ObjSel.Location = New System.Drawing.Point(3, 3)
        Me.ObjSel.Name = "ObjSel"
        Me.ObjSel.Size = New System.Drawing.Size(64, 25)
        Me.ObjSel.TabIndex = 0
        Me.ObjSel.Text = "< Select"
        Me.ObjSel.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.ObjFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 3)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.PntFrm, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(259, 409)
        Me.FrmLyo.TabIndex = 99
        '
        'PrmFrm
        '
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrmFrm.Location = New System.Drawing.Point(3, 250)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Size = New System.Drawing.Size(253, 115)
        Me.PrmFrm.TabIndex = 63
        Me.PrmFrm.TabStop = False
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmLyo.ColumnCount = 4
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrmLyo.Controls.Add(Me.Label1, 0, 0)
        Me.PrmLyo.Controls.Add(Me.HorScl, 1, 0)
        Me.PrmLyo.Controls.Add(Me.FilDot, 0, 3)
        Me.PrmLyo.Controls.Add(Me.VerScl, 3, 0)
        Me.PrmLyo.Controls.Add(Me.FacLab, 2, 0)
        Me.PrmLyo.Controls.Add(Me.RotAng, 3, 1)
        Me.PrmLyo.Controls.Add(Me.Label2, 2, 1)
        Me.PrmLyo.Controls.Add(Me.ColLab, 0, 1)
        Me.PrmLyo.Controls.Add(Me.LayCur, 1, 1)
        Me.PrmLyo.Controls.Add(Me.LayObj, 1, 2)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 4
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.Size = New System.Drawing.Size(247, 96)
        Me.PrmLyo.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(3, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 104
        Me.Label1.Text = "X Scale:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HorScl
        '
        Me.HorScl.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HorScl.Location = New System.Drawing.Point(56, 3)
        Me.HorScl.Name = "HorScl"
        Me.HorScl.Size = New System.Drawing.Size(63, 20)
        Me.HorScl.TabIndex = 0
        Me.HorScl.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FilDot
        '
        Me.FilDot.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.FilDot, 4)
        Me.FilDot.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FilDot.Location = New System.Drawing.Point(3, 75)
        Me.FilDot.Name = "FilDot"
        Me.FilDot.Size = New System.Drawing.Size(152, 18)
        Me.FilDot.TabIndex = 5
        Me.FilDot.Text = "Fill Dot Variable Attributes"
        Me.FilDot.UseVisualStyleBackColor = True
        '
        'VerScl
        '
        Me.VerScl.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VerScl.Location = New System.Drawing.Point(181, 3)
        Me.VerScl.Name = "VerScl"
        Me.VerScl.Size = New System.Drawing.Size(63, 20)
        Me.VerScl.TabIndex = 1
        Me.VerScl.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FacLab
        '
        Me.FacLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.FacLab.AutoSize = True
        Me.FacLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FacLab.Location = New System.Drawing.Point(128, 6)
        Me.FacLab.Name = "FacLab"
        Me.FacLab.Size = New System.Drawing.Size(47, 13)
        Me.FacLab.TabIndex = 100
        Me.FacLab.Text = "Y Scale:"
        Me.FacLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RotAng
        '
        Me.RotAng.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RotAng.Location = New System.Drawing.Point(181, 29)
        Me.RotAng.Name = "RotAng"
        Me.RotAng.Size = New System.Drawing.Size(63, 20)
        Me.RotAng.TabIndex = 2
        Me.RotAng.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(125, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.TabIndex = 106
        Me.Label2.Text = "Rotation:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ColLab
        '
        Me.ColLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ColLab.AutoSize = True
        Me.ColLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ColLab.Location = New System.Drawing.Point(14, 32)
        Me.ColLab.Name = "ColLab"
        Me.ColLab.Size = New System.Drawing.Size(36, 13)
        Me.ColLab.TabIndex = 103
        Me.ColLab.Text = "Layer:"
        Me.ColLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LayCur
        '
        Me.LayCur.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LayCur.AutoSize = True
        Me.LayCur.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LayCur.Location = New System.Drawing.Point(56, 30)
        Me.LayCur.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.LayCur.Name = "LayCur"
        Me.LayCur.Size = New System.Drawing.Size(65, 18)
        Me.LayCur.TabIndex = 3
        Me.LayCur.TabStop = True
        Me.LayCur.Text = "Current"
        Me.LayCur.UseVisualStyleBackColor = True
        '
        'LayObj
        '
        Me.LayObj.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LayObj.AutoSize = True
        Me.LayObj.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LayObj.Location = New System.Drawing.Point(56, 53)
        Me.LayObj.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.LayObj.Name = "LayObj"
        Me.LayObj.Size = New System.Drawing.Size(62, 18)
        Me.LayObj.TabIndex = 4
        Me.LayObj.TabStop = True
        Me.LayObj.Text = "Object"
        Me.LayObj.UseVisualStyleBackColor = True
        '
        'PntFrm
        '
        Me.PntFrm.Controls.Add(Me.PntLyo)
        Me.PntFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PntFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PntFrm.Location = New System.Drawing.Point(3, 59)
        Me.PntFrm.Name = "PntFrm"
        Me.PntFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.PntFrm.Size = New System.Drawing.Size(253, 185)
        Me.PntFrm.TabIndex = 64
        Me.PntFrm.TabStop = False
        Me.PntFrm.Text = "Placement Object"
        '
        'PntLyo
        '
        Me.PntLyo.ColumnCount = 2
        Me.PntLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.PntLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PntLyo.Controls.Add(Me.InsBlk, 0, 1)
        Me.PntLyo.Controls.Add(Me.InsPnt, 0, 0)
        Me.PntLyo.Controls.Add(Me.BlkPan, 1, 2)
        Me.PntLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PntLyo.Location = New System.Drawing.Point(6, 19)
        Me.PntLyo.Name = "PntLyo"
        Me.PntLyo.RowCount = 3
        Me.PntLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PntLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PntLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PntLyo.Size = New System.Drawing.Size(241, 160)
        Me.PntLyo.TabIndex = 1
        '
        'InsBlk
        '
        Me.InsBlk.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.InsBlk.AutoSize = True
        Me.PntLyo.SetColumnSpan(Me.InsBlk, 2)
        Me.InsBlk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.InsBlk.Location = New System.Drawing.Point(3, 21)
        Me.InsBlk.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.InsBlk.Name = "InsBlk"
        Me.InsBlk.Size = New System.Drawing.Size(58, 18)
        Me.InsBlk.TabIndex = 5
        Me.InsBlk.TabStop = True
        Me.InsBlk.Text = "Block"
        Me.InsBlk.UseVisualStyleBackColor = True
        '
        'InsPnt
        '
        Me.InsPnt.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.InsPnt.AutoSize = True
        Me.PntLyo.SetColumnSpan(Me.InsPnt, 2)
        Me.InsPnt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.InsPnt.Location = New System.Drawing.Point(3, 1)
        Me.InsPnt.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.InsPnt.Name = "InsPnt"
        Me.InsPnt.Size = New System.Drawing.Size(55, 18)
        Me.InsPnt.TabIndex = 4
        Me.InsPnt.TabStop = True
        Me.InsPnt.Text = "Point"
        Me.InsPnt.UseVisualStyleBackColor = True
        '
        'BlkPan
        '
        Me.BlkPan.BackColor = System.Drawing.SystemColors.Window
        Me.BlkPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.BlkPan.Controls.Add(Me.BlkLst)
        Me.BlkPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkPan.Location = New System.Drawing.Point(19, 43)
        Me.BlkPan.Name = "BlkPan"
        Me.BlkPan.Size = New System.Drawing.Size(219, 114)
        Me.BlkPan.TabIndex = 6
        '
        'BlkLst
        '
        Me.BlkLst.BackColor = System.Drawing.SystemColors.Window
        Me.BlkLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.BlkLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkLst.Location = New System.Drawing.Point(0, 0)
        Me.BlkLst.Name = "BlkLst"
        Me.BlkLst.Size = New System.Drawing.Size(215, 104)
        Me.BlkLst.Sorted = True
        Me.BlkLst.TabIndex = 0
        '
        'BlkInsertOnObj
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(265, 415)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(275, 445)
        Me.Name = "BlkInsertOnObj"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Block Insert On Objects"
        Me.BtnLyo.ResumeLayout(False)
        Me.ObjFrm.ResumeLayout(False)
        Me.ObjFrm.PerformLayout()
        Me.ObjLyo.ResumeLayout(False)
        Me.ObjLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.PntFrm.ResumeLayout(False)
        Me.PntLyo.ResumeLayout(False)
        Me.PntLyo.PerformLayout()
        Me.BlkPan.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents ObjFrm As System.Windows.Forms.GroupBox
    Public WithEvents ObjSel As System.Windows.Forms.Button
    Public WithEvents ObjRes As System.Windows.Forms.Label
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ObjLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents FacLab As System.Windows.Forms.Label
    Friend WithEvents FilDot As System.Windows.Forms.CheckBox
    Friend WithEvents VerScl As System.Windows.Forms.TextBox
    Friend WithEvents PntFrm As System.Windows.Forms.GroupBox
    Public WithEvents BlkLst As System.Windows.Forms.ListBox
    Public WithEvents ColLab As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents HorScl As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RotAng As System.Windows.Forms.TextBox
    Friend WithEvents LayCur As System.Windows.Forms.RadioButton
    Friend WithEvents LayObj As System.Windows.Forms.RadioButton
    Friend WithEvents PntLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents InsPnt As System.Windows.Forms.RadioButton
    Friend WithEvents InsBlk As System.Windows.Forms.RadioButton
    Friend WithEvents BlkPan As System.Windows.Forms.Panel
End Class

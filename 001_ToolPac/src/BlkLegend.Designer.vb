<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BlkLegend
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BlkLegend))
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SclLab = New System.Windows.Forms.Label()
        Me.BlkScl = New System.Windows.Forms.TextBox()
        Me.BlkFrm = New System.Windows.Forms.GroupBox()
        Me.BlkPan = New System.Windows.Forms.Panel()
        Me.BlkLst = New System.Windows.Forms.ListBox()
        Me.BlkBar = New System.Windows.Forms.ToolStrip()
        Me.BlkAll = New System.Windows.Forms.ToolStripButton()
        Me.BlkNon = New System.Windows.Forms.ToolStripButton()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FldFrm = New System.Windows.Forms.GroupBox()
        Me.FldLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FldDes = New System.Windows.Forms.CheckBox()
        Me.FldNam = New System.Windows.Forms.CheckBox()
        Me.FldCnt = New System.Windows.Forms.CheckBox()
        Me.FldSym = New System.Windows.Forms.CheckBox()
        Me.FrmLyo.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.BlkFrm.SuspendLayout()
        Me.BlkPan.SuspendLayout()
        Me.BlkBar.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.FldFrm.SuspendLayout()
        Me.FldLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.BlkFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 3)
        Me.FrmLyo.Controls.Add(Me.FldFrm, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(240, 395)
        Me.FrmLyo.TabIndex = 0
        '
        'PrmFrm
        '
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrmFrm.Location = New System.Drawing.Point(6, 306)
        Me.PrmFrm.Margin = New System.Windows.Forms.Padding(6)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Size = New System.Drawing.Size(228, 45)
        Me.PrmFrm.TabIndex = 2
        Me.PrmFrm.TabStop = False
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.ColumnCount = 2
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.Controls.Add(Me.SclLab, 0, 0)
        Me.PrmLyo.Controls.Add(Me.BlkScl, 1, 0)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 1
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.Size = New System.Drawing.Size(222, 26)
        Me.PrmLyo.TabIndex = 0
        '
        'SclLab
        '
        Me.SclLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SclLab.AutoSize = True
        Me.SclLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SclLab.Location = New System.Drawing.Point(3, 6)
        Me.SclLab.Name = "SclLab"
        Me.SclLab.Size = New System.Drawing.Size(67, 13)
        Me.SclLab.TabIndex = 0
        Me.SclLab.Text = "Block Scale:"
        Me.SclLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BlkScl
        '
        Me.BlkScl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BlkScl.Location = New System.Drawing.Point(76, 3)
        Me.BlkScl.Name = "BlkScl"
        Me.BlkScl.Size = New System.Drawing.Size(143, 20)
        Me.BlkScl.TabIndex = 0
        Me.BlkScl.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BlkFrm
        '
        Me.BlkFrm.Controls.Add(Me.BlkPan)
        Me.BlkFrm.Controls.Add(Me.BlkBar)
        Me.BlkFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BlkFrm.Location = New System.Drawing.Point(6, 6)
        Me.BlkFrm.Margin = New System.Windows.Forms.Padding(6)
        Me.BlkFrm.Name = "BlkFrm"
        Me.BlkFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.BlkFrm.Size = New System.Drawing.Size(228, 209)
        Me.BlkFrm.TabIndex = 0
        Me.BlkFrm.TabStop = False
        Me.BlkFrm.Text = "Process Blocks"
        '
        'BlkPan
        '
        Me.BlkPan.BackColor = System.Drawing.SystemColors.Window
        Me.BlkPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.BlkPan.Controls.Add(Me.BlkLst)
        Me.BlkPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkPan.Location = New System.Drawing.Point(6, 19)
        Me.BlkPan.Name = "BlkPan"
        Me.BlkPan.Size = New System.Drawing.Size(192, 184)
        Me.BlkPan.TabIndex = 18
        '
        'BlkLst
        '
        Me.BlkLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.BlkLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkLst.FormattingEnabled = True
        Me.BlkLst.Location = New System.Drawing.Point(0, 0)
        Me.BlkLst.Name = "BlkLst"
        Me.BlkLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.BlkLst.Size = New System.Drawing.Size(188, 180)
        Me.BlkLst.Sorted = True
        Me.BlkLst.TabIndex = 0
        '
        'BlkBar
        '
        Me.BlkBar.Dock = System.Windows.Forms.DockStyle.Right
        Me.BlkBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.BlkBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BlkAll, Me.BlkNon})
        Me.BlkBar.Location = New System.Drawing.Point(198, 19)
        Me.BlkBar.Name = "BlkBar"
        Me.BlkBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.BlkBar.Size = New System.Drawing.Size(24, 184)
        Me.BlkBar.TabIndex = 99
        '
        'BlkAll
        '
        Me.BlkAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BlkAll.Image = CType(resources.GetObject("BlkAll.Image"), System.Drawing.Image)
        Me.BlkAll.ImageTransparentColor = System.Drawing.Color.White
        Me.BlkAll.Name = "BlkAll"
        Me.BlkAll.Size = New System.Drawing.Size(21, 20)
        Me.BlkAll.Text = "Select All"
        '
        'BlkNon
        '
        Me.BlkNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BlkNon.Image = CType(resources.GetObject("BlkNon.Image"), System.Drawing.Image)
        Me.BlkNon.ImageTransparentColor = System.Drawing.Color.White
        Me.BlkNon.Name = "BlkNon"
        Me.BlkNon.Size = New System.Drawing.Size(21, 20)
        Me.BlkNon.Text = "Clear All"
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
        Me.BtnLyo.Location = New System.Drawing.Point(3, 360)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(234, 32)
        Me.BtnLyo.TabIndex = 60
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
        Me.Accept.Size = New System.Drawing.Size(72, 26)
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
        Me.Cancel.Location = New System.Drawing.Point(81, 3)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(72, 26)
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
        Me.ShoHlp.Location = New System.Drawing.Point(159, 3)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(72, 26)
        Me.ShoHlp.TabIndex = 5
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'FldFrm
        '
        Me.FldFrm.Controls.Add(Me.FldLyo)
        Me.FldFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FldFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FldFrm.Location = New System.Drawing.Point(6, 227)
        Me.FldFrm.Margin = New System.Windows.Forms.Padding(6)
        Me.FldFrm.Name = "FldFrm"
        Me.FldFrm.Size = New System.Drawing.Size(228, 67)
        Me.FldFrm.TabIndex = 1
        Me.FldFrm.TabStop = False
        Me.FldFrm.Text = "Include Fields"
        '
        'FldLyo
        '
        Me.FldLyo.AutoSize = True
        Me.FldLyo.ColumnCount = 2
        Me.FldLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FldLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FldLyo.Controls.Add(Me.FldDes, 1, 1)
        Me.FldLyo.Controls.Add(Me.FldNam, 0, 1)
        Me.FldLyo.Controls.Add(Me.FldCnt, 1, 0)
        Me.FldLyo.Controls.Add(Me.FldSym, 0, 0)
        Me.FldLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FldLyo.Location = New System.Drawing.Point(3, 16)
        Me.FldLyo.Name = "FldLyo"
        Me.FldLyo.RowCount = 2
        Me.FldLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FldLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FldLyo.Size = New System.Drawing.Size(222, 48)
        Me.FldLyo.TabIndex = 0
        '
        'FldDes
        '
        Me.FldDes.AutoSize = True
        Me.FldDes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FldDes.Location = New System.Drawing.Point(114, 27)
        Me.FldDes.Name = "FldDes"
        Me.FldDes.Size = New System.Drawing.Size(105, 18)
        Me.FldDes.TabIndex = 3
        Me.FldDes.Text = "Block Description"
        Me.FldDes.UseVisualStyleBackColor = True
        '
        'FldNam
        '
        Me.FldNam.AutoSize = True
        Me.FldNam.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FldNam.Location = New System.Drawing.Point(3, 27)
        Me.FldNam.Name = "FldNam"
        Me.FldNam.Size = New System.Drawing.Size(90, 18)
        Me.FldNam.TabIndex = 2
        Me.FldNam.Text = "Block Name"
        Me.FldNam.UseVisualStyleBackColor = True
        '
        'FldCnt
        '
        Me.FldCnt.AutoSize = True
        Me.FldCnt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FldCnt.Location = New System.Drawing.Point(114, 3)
        Me.FldCnt.Name = "FldCnt"
        Me.FldCnt.Size = New System.Drawing.Size(90, 18)
        Me.FldCnt.TabIndex = 1
        Me.FldCnt.Text = "Block Count"
        Me.FldCnt.UseVisualStyleBackColor = True
        '
        'FldSym
        '
        Me.FldSym.AutoSize = True
        Me.FldSym.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FldSym.Location = New System.Drawing.Point(3, 3)
        Me.FldSym.Name = "FldSym"
        Me.FldSym.Size = New System.Drawing.Size(96, 18)
        Me.FldSym.TabIndex = 0
        Me.FldSym.Text = "Block Symbol"
        Me.FldSym.UseVisualStyleBackColor = True
        '
        'BlkLegend
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(240, 395)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(250, 250)
        Me.Name = "BlkLegend"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Block Legend Generator"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.BlkFrm.ResumeLayout(False)
        Me.BlkFrm.PerformLayout()
        Me.BlkPan.ResumeLayout(False)
        Me.BlkBar.ResumeLayout(False)
        Me.BlkBar.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.FldFrm.ResumeLayout(False)
        Me.FldFrm.PerformLayout()
        Me.FldLyo.ResumeLayout(False)
        Me.FldLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BlkFrm As System.Windows.Forms.GroupBox
    Friend WithEvents BlkPan As System.Windows.Forms.Panel
    Friend WithEvents BlkLst As System.Windows.Forms.ListBox
    Friend WithEvents BlkBar As System.Windows.Forms.ToolStrip
    Friend WithEvents BlkAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents BlkNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents FldFrm As System.Windows.Forms.GroupBox
    Friend WithEvents FldLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FldCnt As System.Windows.Forms.CheckBox
    Friend WithEvents FldSym As System.Windows.Forms.CheckBox
    Friend WithEvents FldDes As System.Windows.Forms.CheckBox
    Friend WithEvents FldNam As System.Windows.Forms.CheckBox
    Friend WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SclLab As System.Windows.Forms.Label
    Friend WithEvents BlkScl As System.Windows.Forms.TextBox

End Class

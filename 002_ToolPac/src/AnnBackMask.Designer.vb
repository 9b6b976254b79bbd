<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnnBackMask
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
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

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AnnBackMask))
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
        Me.ColLab = New System.Windows.Forms.Label()
        Me.BakSwt = New System.Windows.Forms.Label()
        Me.FacLab = New System.Windows.Forms.Label()
        Me.BakMsk = New System.Windows.Forms.CheckBox()
        Me.UseBak = New System.Windows.Forms.CheckBox()
        Me.OfsFac = New System.Windows.Forms.TextBox()
        Me.BakSel = New System.Windows.Forms.Button()
        Me.BakCol = New System.Windows.Forms.TextBox()
        Me.AttFrm = New System.Windows.Forms.GroupBox()
        Me.AttLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TagLst = New System.Windows.Forms.ListBox()
        Me.TagBar = New System.Windows.Forms.ToolStrip()
        Me.TagSel = New System.Windows.Forms.ToolStripButton()
        Me.TagClr = New System.Windows.Forms.ToolStripButton()
        Me.IgnBlk = New System.Windows.Forms.CheckBox()
        Me.BtnLyo.SuspendLayout()
        Me.ObjFrm.SuspendLayout()
        Me.ObjLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.AttFrm.SuspendLayout()
        Me.AttLyo.SuspendLayout()
        Me.TagBar.SuspendLayout()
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
        Me.BtnLyo.Location = New System.Drawing.Point(27, 388)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(234, 35)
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
        Me.Accept.Size = New System.Drawing.Size(72, 29)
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
        Me.Cancel.Size = New System.Drawing.Size(72, 29)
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
        Me.ShoHlp.Size = New System.Drawing.Size(72, 29)
        Me.ShoHlp.TabIndex = 5
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'ObjFrm
        '
        Me.ObjFrm.AutoSize = True
        Me.ObjFrm.Controls.Add(Me.ObjLyo)
        Me.ObjFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ObjFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ObjFrm.Location = New System.Drawing.Point(3, 3)
        Me.ObjFrm.Name = "ObjFrm"
        Me.ObjFrm.Size = New System.Drawing.Size(282, 50)
        Me.ObjFrm.TabIndex = 62
        Me.ObjFrm.TabStop = False
        Me.ObjFrm.Text = "Objects"
        '
        'ObjLyo
        '
        Me.ObjLyo.AutoSize = True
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
        Me.ObjLyo.Size = New System.Drawing.Size(276, 31)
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
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.AttFrm, 0, 2)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(288, 426)
        Me.FrmLyo.TabIndex = 99
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = True
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrmFrm.Location = New System.Drawing.Point(3, 59)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Size = New System.Drawing.Size(282, 120)
        Me.PrmFrm.TabIndex = 63
        Me.PrmFrm.TabStop = False
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.ColumnCount = 4
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.Controls.Add(Me.ColLab, 0, 2)
        Me.PrmLyo.Controls.Add(Me.BakSwt, 2, 3)
        Me.PrmLyo.Controls.Add(Me.FacLab, 0, 1)
        Me.PrmLyo.Controls.Add(Me.BakMsk, 1, 0)
        Me.PrmLyo.Controls.Add(Me.UseBak, 1, 2)
        Me.PrmLyo.Controls.Add(Me.OfsFac, 1, 1)
        Me.PrmLyo.Controls.Add(Me.BakSel, 3, 3)
        Me.PrmLyo.Controls.Add(Me.BakCol, 1, 3)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 4
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.Size = New System.Drawing.Size(276, 101)
        Me.PrmLyo.TabIndex = 0
        '
        'ColLab
        '
        Me.ColLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ColLab.AutoSize = True
        Me.ColLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ColLab.Location = New System.Drawing.Point(9, 55)
        Me.ColLab.Name = "ColLab"
        Me.ColLab.Size = New System.Drawing.Size(34, 13)
        Me.ColLab.TabIndex = 103
        Me.ColLab.Text = "Color:"
        Me.ColLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BakSwt
        '
        Me.BakSwt.AutoSize = True
        Me.BakSwt.BackColor = System.Drawing.Color.Red
        Me.BakSwt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.BakSwt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BakSwt.Location = New System.Drawing.Point(195, 77)
        Me.BakSwt.Margin = New System.Windows.Forms.Padding(3)
        Me.BakSwt.Name = "BakSwt"
        Me.BakSwt.Size = New System.Drawing.Size(21, 21)
        Me.BakSwt.TabIndex = 101
        '
        'FacLab
        '
        Me.FacLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.FacLab.AutoSize = True
        Me.FacLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FacLab.Location = New System.Drawing.Point(3, 30)
        Me.FacLab.Name = "FacLab"
        Me.FacLab.Size = New System.Drawing.Size(40, 13)
        Me.FacLab.TabIndex = 100
        Me.FacLab.Text = "Factor:"
        Me.FacLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BakMsk
        '
        Me.BakMsk.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.BakMsk.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.BakMsk, 2)
        Me.BakMsk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BakMsk.Location = New System.Drawing.Point(49, 3)
        Me.BakMsk.Name = "BakMsk"
        Me.BakMsk.Size = New System.Drawing.Size(141, 18)
        Me.BakMsk.TabIndex = 0
        Me.BakMsk.Text = "Use Background Mask"
        Me.BakMsk.UseVisualStyleBackColor = True
        '
        'UseBak
        '
        Me.UseBak.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.UseBak.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.UseBak, 2)
        Me.UseBak.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UseBak.Location = New System.Drawing.Point(49, 53)
        Me.UseBak.Name = "UseBak"
        Me.UseBak.Size = New System.Drawing.Size(139, 18)
        Me.UseBak.TabIndex = 2
        Me.UseBak.Text = "Use Background Color"
        Me.UseBak.UseVisualStyleBackColor = True
        '
        'OfsFac
        '
        Me.OfsFac.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OfsFac.Location = New System.Drawing.Point(49, 27)
        Me.OfsFac.Name = "OfsFac"
        Me.OfsFac.Size = New System.Drawing.Size(140, 20)
        Me.OfsFac.TabIndex = 1
        '
        'BakSel
        '
        Me.BakSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BakSel.Location = New System.Drawing.Point(222, 77)
        Me.BakSel.Name = "BakSel"
        Me.BakSel.Size = New System.Drawing.Size(51, 21)
        Me.BakSel.TabIndex = 99
        Me.BakSel.TabStop = False
        Me.BakSel.Text = "Select ..."
        Me.BakSel.UseVisualStyleBackColor = True
        '
        'BakCol
        '
        Me.BakCol.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BakCol.Location = New System.Drawing.Point(49, 77)
        Me.BakCol.Name = "BakCol"
        Me.BakCol.Size = New System.Drawing.Size(140, 20)
        Me.BakCol.TabIndex = 102
        '
        'AttFrm
        '
        Me.AttFrm.Controls.Add(Me.AttLyo)
        Me.AttFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AttFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AttFrm.Location = New System.Drawing.Point(3, 185)
        Me.AttFrm.Name = "AttFrm"
        Me.AttFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 3)
        Me.AttFrm.Size = New System.Drawing.Size(282, 197)
        Me.AttFrm.TabIndex = 64
        Me.AttFrm.TabStop = False
        Me.AttFrm.Text = "Attributes"
        '
        'AttLyo
        '
        Me.AttLyo.ColumnCount = 1
        Me.AttLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.AttLyo.Controls.Add(Me.TagLst, 0, 1)
        Me.AttLyo.Controls.Add(Me.TagBar, 0, 0)
        Me.AttLyo.Controls.Add(Me.IgnBlk, 0, 2)
        Me.AttLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AttLyo.Location = New System.Drawing.Point(6, 16)
        Me.AttLyo.Name = "AttLyo"
        Me.AttLyo.RowCount = 3
        Me.AttLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AttLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.AttLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AttLyo.Size = New System.Drawing.Size(270, 178)
        Me.AttLyo.TabIndex = 15
        '
        'TagLst
        '
        Me.TagLst.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TagLst.BackColor = System.Drawing.SystemColors.Window
        Me.TagLst.Location = New System.Drawing.Point(3, 28)
        Me.TagLst.Name = "TagLst"
        Me.TagLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.TagLst.Size = New System.Drawing.Size(264, 121)
        Me.TagLst.Sorted = True
        Me.TagLst.TabIndex = 0
        '
        'TagBar
        '
        Me.TagBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TagBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TagBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TagSel, Me.TagClr})
        Me.TagBar.Location = New System.Drawing.Point(0, 0)
        Me.TagBar.Name = "TagBar"
        Me.TagBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TagBar.Size = New System.Drawing.Size(270, 25)
        Me.TagBar.TabIndex = 14
        Me.TagBar.Text = "ToolStrip2"
        '
        'TagSel
        '
        Me.TagSel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TagSel.Image = CType(resources.GetObject("TagSel.Image"), System.Drawing.Image)
        Me.TagSel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TagSel.ImageTransparentColor = System.Drawing.Color.White
        Me.TagSel.Name = "TagSel"
        Me.TagSel.Size = New System.Drawing.Size(23, 22)
        Me.TagSel.Text = "Select All"
        '
        'TagClr
        '
        Me.TagClr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TagClr.Image = CType(resources.GetObject("TagClr.Image"), System.Drawing.Image)
        Me.TagClr.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TagClr.ImageTransparentColor = System.Drawing.Color.White
        Me.TagClr.Name = "TagClr"
        Me.TagClr.Size = New System.Drawing.Size(23, 22)
        Me.TagClr.Text = "Clear All"
        '
        'IgnBlk
        '
        Me.IgnBlk.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.IgnBlk.AutoSize = True
        Me.IgnBlk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.IgnBlk.Location = New System.Drawing.Point(3, 157)
        Me.IgnBlk.Name = "IgnBlk"
        Me.IgnBlk.Size = New System.Drawing.Size(139, 18)
        Me.IgnBlk.TabIndex = 104
        Me.IgnBlk.Text = "Ignore Blank Attributes"
        Me.IgnBlk.UseVisualStyleBackColor = True
        '
        'AnnBackMask
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(294, 432)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AnnBackMask"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Annotation Background Mask"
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
        Me.AttFrm.ResumeLayout(False)
        Me.AttLyo.ResumeLayout(False)
        Me.AttLyo.PerformLayout()
        Me.TagBar.ResumeLayout(False)
        Me.TagBar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnLyo As TableLayoutPanel
    Public WithEvents Accept As Button
    Public WithEvents Cancel As Button
    Public WithEvents ShoHlp As Button
    Public WithEvents ObjFrm As GroupBox
    Public WithEvents ObjSel As Button
    Public WithEvents ObjRes As Label
    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents ObjLyo As TableLayoutPanel
    Friend WithEvents PrmFrm As GroupBox
    Friend WithEvents PrmLyo As TableLayoutPanel
    Public WithEvents FacLab As Label
    Friend WithEvents BakMsk As CheckBox
    Friend WithEvents UseBak As CheckBox
    Friend WithEvents OfsFac As TextBox
    Public WithEvents BakSel As Button
    Friend WithEvents AttFrm As GroupBox
    Public WithEvents TagLst As ListBox
    Friend WithEvents TagBar As ToolStrip
    Friend WithEvents TagSel As ToolStripButton
    Friend WithEvents TagClr As ToolStripButton
    Public WithEvents ColLab As Label
    Friend WithEvents BakSwt As Label
    Friend WithEvents BakCol As TextBox
    Friend WithEvents IgnBlk As CheckBox
    Friend WithEvents AttLyo As TableLayoutPanel
End Class

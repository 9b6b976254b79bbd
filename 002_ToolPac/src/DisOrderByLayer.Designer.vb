<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisOrderByLayer
	Inherits System.Windows.Forms.Form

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

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DisOrderByLayer))
		Me.PrcFrm = New System.Windows.Forms.GroupBox()
		Me.LayLst = New System.Windows.Forms.CheckedListBox()
		Me.PrcBar = New System.Windows.Forms.ToolStrip()
		Me.OrdSav = New System.Windows.Forms.ToolStripButton()
		Me.PrcOne = New System.Windows.Forms.ToolStripSeparator()
		Me.MovTop = New System.Windows.Forms.ToolStripButton()
		Me.MovUpp = New System.Windows.Forms.ToolStripButton()
		Me.MovDnn = New System.Windows.Forms.ToolStripButton()
		Me.MovBot = New System.Windows.Forms.ToolStripButton()
		Me.LayRev = New System.Windows.Forms.ToolStripButton()
		Me.LaySrt = New System.Windows.Forms.ToolStripButton()
		Me.LayScn = New System.Windows.Forms.ToolStripButton()
		Me.PrcTwo = New System.Windows.Forms.ToolStripSeparator()
		Me.SelAll = New System.Windows.Forms.ToolStripButton()
		Me.SelNon = New System.Windows.Forms.ToolStripButton()
		Me.LayInv = New System.Windows.Forms.ToolStripButton()
		Me.OrdFrm = New System.Windows.Forms.GroupBox()
		Me.OrdLst = New System.Windows.Forms.ListBox()
		Me.OrdBar = New System.Windows.Forms.ToolStrip()
		Me.AddNam = New System.Windows.Forms.ToolStripTextBox()
		Me.OrdAdd = New System.Windows.Forms.ToolStripButton()
		Me.OrdRen = New System.Windows.Forms.ToolStripButton()
		Me.OrdCpy = New System.Windows.Forms.ToolStripButton()
		Me.OrdDel = New System.Windows.Forms.ToolStripButton()
		Me.OrdOne = New System.Windows.Forms.ToolStripSeparator()
		Me.CnvOld = New System.Windows.Forms.ToolStripButton()
		Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
		Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
		Me.ShoHlp = New System.Windows.Forms.Button()
		Me.Cancel = New System.Windows.Forms.Button()
		Me.Accept = New System.Windows.Forms.Button()
		Me.SplCon = New System.Windows.Forms.SplitContainer()
		Me.PrcFrm.SuspendLayout()
		Me.PrcBar.SuspendLayout()
		Me.OrdFrm.SuspendLayout()
		Me.OrdBar.SuspendLayout()
		Me.FrmLyo.SuspendLayout()
		Me.BtnLyo.SuspendLayout()
		Me.SplCon.Panel1.SuspendLayout()
		Me.SplCon.Panel2.SuspendLayout()
		Me.SplCon.SuspendLayout()
		Me.SuspendLayout()
		'
		'PrcFrm
		'
		Me.PrcFrm.Controls.Add(Me.LayLst)
		Me.PrcFrm.Controls.Add(Me.PrcBar)
		Me.PrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
		Me.PrcFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.PrcFrm.Location = New System.Drawing.Point(0, 0)
		Me.PrcFrm.Name = "PrcFrm"
		Me.PrcFrm.Padding = New System.Windows.Forms.Padding(9, 6, 9, 6)
		Me.PrcFrm.Size = New System.Drawing.Size(335, 395)
		Me.PrcFrm.TabIndex = 0
		Me.PrcFrm.TabStop = False
		Me.PrcFrm.Text = "Process Layers"
		'
		'LayLst
		'
		Me.LayLst.Dock = System.Windows.Forms.DockStyle.Fill
		Me.LayLst.FormattingEnabled = True
		Me.LayLst.Location = New System.Drawing.Point(9, 44)
		Me.LayLst.Name = "LayLst"
		Me.LayLst.Size = New System.Drawing.Size(317, 345)
		Me.LayLst.TabIndex = 36
		'
		'PrcBar
		'
		Me.PrcBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.PrcBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OrdSav, Me.PrcOne, Me.MovTop, Me.MovUpp, Me.MovDnn, Me.MovBot, Me.LayRev, Me.LaySrt, Me.LayScn, Me.PrcTwo, Me.SelAll, Me.SelNon, Me.LayInv})
		Me.PrcBar.Location = New System.Drawing.Point(9, 19)
		Me.PrcBar.Name = "PrcBar"
		Me.PrcBar.Padding = New System.Windows.Forms.Padding(0)
		Me.PrcBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
		Me.PrcBar.Size = New System.Drawing.Size(317, 25)
		Me.PrcBar.TabIndex = 37
		'
		'OrdSav
		'
		Me.OrdSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.OrdSav.Image = CType(resources.GetObject("OrdSav.Image"), System.Drawing.Image)
		Me.OrdSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.OrdSav.ImageTransparentColor = System.Drawing.Color.White
		Me.OrdSav.Name = "OrdSav"
		Me.OrdSav.Size = New System.Drawing.Size(23, 22)
		Me.OrdSav.Text = "Save Layer Assignments"
		'
		'PrcOne
		'
		Me.PrcOne.Name = "PrcOne"
		Me.PrcOne.Size = New System.Drawing.Size(6, 25)
		'
		'MovTop
		'
		Me.MovTop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.MovTop.Image = CType(resources.GetObject("MovTop.Image"), System.Drawing.Image)
		Me.MovTop.ImageTransparentColor = System.Drawing.Color.White
		Me.MovTop.Name = "MovTop"
		Me.MovTop.Size = New System.Drawing.Size(23, 22)
		Me.MovTop.Text = "Move to Top"
		'
		'MovUpp
		'
		Me.MovUpp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.MovUpp.Image = CType(resources.GetObject("MovUpp.Image"), System.Drawing.Image)
		Me.MovUpp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.MovUpp.ImageTransparentColor = System.Drawing.Color.White
		Me.MovUpp.Name = "MovUpp"
		Me.MovUpp.Size = New System.Drawing.Size(23, 22)
		Me.MovUpp.Text = "Move Up"
		'
		'MovDnn
		'
		Me.MovDnn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.MovDnn.Image = CType(resources.GetObject("MovDnn.Image"), System.Drawing.Image)
		Me.MovDnn.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.MovDnn.ImageTransparentColor = System.Drawing.Color.White
		Me.MovDnn.Name = "MovDnn"
		Me.MovDnn.Size = New System.Drawing.Size(23, 22)
		Me.MovDnn.Text = "Move Down"
		'
		'MovBot
		'
		Me.MovBot.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.MovBot.Image = CType(resources.GetObject("MovBot.Image"), System.Drawing.Image)
		Me.MovBot.ImageTransparentColor = System.Drawing.Color.White
		Me.MovBot.Name = "MovBot"
		Me.MovBot.Size = New System.Drawing.Size(23, 22)
		Me.MovBot.Text = "Move to Bottom"
		'
		'LayRev
		'
		Me.LayRev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.LayRev.Image = CType(resources.GetObject("LayRev.Image"), System.Drawing.Image)
		Me.LayRev.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.LayRev.ImageTransparentColor = System.Drawing.Color.White
		Me.LayRev.Name = "LayRev"
		Me.LayRev.Size = New System.Drawing.Size(23, 22)
		Me.LayRev.Text = "Reverse Checked"
		'
		'LaySrt
		'
		Me.LaySrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.LaySrt.Image = CType(resources.GetObject("LaySrt.Image"), System.Drawing.Image)
		Me.LaySrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.LaySrt.ImageTransparentColor = System.Drawing.Color.White
		Me.LaySrt.Name = "LaySrt"
		Me.LaySrt.Size = New System.Drawing.Size(23, 22)
		Me.LaySrt.Text = "Sort Ascending"
		'
		'LayScn
		'
		Me.LayScn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.LayScn.Image = CType(resources.GetObject("LayScn.Image"), System.Drawing.Image)
		Me.LayScn.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.LayScn.ImageTransparentColor = System.Drawing.Color.White
		Me.LayScn.Name = "LayScn"
		Me.LayScn.Size = New System.Drawing.Size(23, 22)
		Me.LayScn.Text = "Scan Drawing"
		'
		'PrcTwo
		'
		Me.PrcTwo.Name = "PrcTwo"
		Me.PrcTwo.Size = New System.Drawing.Size(6, 25)
		'
		'SelAll
		'
		Me.SelAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.SelAll.Image = CType(resources.GetObject("SelAll.Image"), System.Drawing.Image)
		Me.SelAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.SelAll.ImageTransparentColor = System.Drawing.Color.White
		Me.SelAll.Name = "SelAll"
		Me.SelAll.Size = New System.Drawing.Size(23, 22)
		Me.SelAll.Text = "Check All"
		'
		'SelNon
		'
		Me.SelNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.SelNon.Image = CType(resources.GetObject("SelNon.Image"), System.Drawing.Image)
		Me.SelNon.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.SelNon.ImageTransparentColor = System.Drawing.Color.White
		Me.SelNon.Name = "SelNon"
		Me.SelNon.Size = New System.Drawing.Size(23, 22)
		Me.SelNon.Text = "Clear All"
		'
		'LayInv
		'
		Me.LayInv.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.LayInv.Image = CType(resources.GetObject("LayInv.Image"), System.Drawing.Image)
		Me.LayInv.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.LayInv.ImageTransparentColor = System.Drawing.Color.White
		Me.LayInv.Name = "LayInv"
		Me.LayInv.Size = New System.Drawing.Size(23, 22)
		Me.LayInv.Text = "Invert All Toggles"
		'
		'OrdFrm
		'
		Me.OrdFrm.Controls.Add(Me.OrdLst)
		Me.OrdFrm.Controls.Add(Me.OrdBar)
		Me.OrdFrm.Dock = System.Windows.Forms.DockStyle.Fill
		Me.OrdFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.OrdFrm.Location = New System.Drawing.Point(0, 0)
		Me.OrdFrm.Name = "OrdFrm"
		Me.OrdFrm.Padding = New System.Windows.Forms.Padding(9, 6, 9, 6)
		Me.OrdFrm.Size = New System.Drawing.Size(275, 395)
		Me.OrdFrm.TabIndex = 2
		Me.OrdFrm.TabStop = False
		Me.OrdFrm.Text = "Saved Orders"
		'
		'OrdLst
		'
		Me.OrdLst.Dock = System.Windows.Forms.DockStyle.Fill
		Me.OrdLst.FormattingEnabled = True
		Me.OrdLst.Location = New System.Drawing.Point(9, 44)
		Me.OrdLst.Name = "OrdLst"
		Me.OrdLst.Size = New System.Drawing.Size(257, 345)
		Me.OrdLst.Sorted = True
		Me.OrdLst.TabIndex = 0
		'
		'OrdBar
		'
		Me.OrdBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.OrdBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddNam, Me.OrdAdd, Me.OrdRen, Me.OrdCpy, Me.OrdDel, Me.OrdOne, Me.CnvOld})
		Me.OrdBar.Location = New System.Drawing.Point(9, 19)
		Me.OrdBar.Name = "OrdBar"
		Me.OrdBar.Padding = New System.Windows.Forms.Padding(0)
		Me.OrdBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
		Me.OrdBar.Size = New System.Drawing.Size(257, 25)
		Me.OrdBar.TabIndex = 38
		'
		'AddNam
		'
		Me.AddNam.AutoSize = False
		Me.AddNam.Name = "AddNam"
		Me.AddNam.Size = New System.Drawing.Size(120, 25)
		'
		'OrdAdd
		'
		Me.OrdAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.OrdAdd.Image = CType(resources.GetObject("OrdAdd.Image"), System.Drawing.Image)
		Me.OrdAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.OrdAdd.ImageTransparentColor = System.Drawing.Color.White
		Me.OrdAdd.Name = "OrdAdd"
		Me.OrdAdd.Size = New System.Drawing.Size(23, 22)
		Me.OrdAdd.Text = "Add New Order"
		'
		'OrdRen
		'
		Me.OrdRen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.OrdRen.Image = CType(resources.GetObject("OrdRen.Image"), System.Drawing.Image)
		Me.OrdRen.ImageTransparentColor = System.Drawing.Color.White
		Me.OrdRen.Name = "OrdRen"
		Me.OrdRen.Size = New System.Drawing.Size(23, 22)
		Me.OrdRen.Text = "Rename Order"
		'
		'OrdCpy
		'
		Me.OrdCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.OrdCpy.Image = CType(resources.GetObject("OrdCpy.Image"), System.Drawing.Image)
		Me.OrdCpy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.OrdCpy.ImageTransparentColor = System.Drawing.Color.White
		Me.OrdCpy.Name = "OrdCpy"
		Me.OrdCpy.Size = New System.Drawing.Size(23, 22)
		Me.OrdCpy.Text = "Create Copy"
		'
		'OrdDel
		'
		Me.OrdDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.OrdDel.Image = CType(resources.GetObject("OrdDel.Image"), System.Drawing.Image)
		Me.OrdDel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.OrdDel.ImageTransparentColor = System.Drawing.Color.White
		Me.OrdDel.Name = "OrdDel"
		Me.OrdDel.Size = New System.Drawing.Size(23, 22)
		Me.OrdDel.Text = "Delete Selected Order"
		'
		'OrdOne
		'
		Me.OrdOne.Name = "OrdOne"
		Me.OrdOne.Size = New System.Drawing.Size(6, 25)
		'
		'CnvOld
		'
		Me.CnvOld.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.CnvOld.Image = CType(resources.GetObject("CnvOld.Image"), System.Drawing.Image)
		Me.CnvOld.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.CnvOld.ImageTransparentColor = System.Drawing.Color.White
		Me.CnvOld.Name = "CnvOld"
		Me.CnvOld.Size = New System.Drawing.Size(23, 22)
		Me.CnvOld.Text = "Convert Previous Data"
		'
		'FrmLyo
		'
		Me.FrmLyo.ColumnCount = 1
		Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
		Me.FrmLyo.Controls.Add(Me.SplCon, 0, 0)
		Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
		Me.FrmLyo.Location = New System.Drawing.Point(6, 6)
		Me.FrmLyo.Name = "FrmLyo"
		Me.FrmLyo.RowCount = 2
		Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
		Me.FrmLyo.Size = New System.Drawing.Size(616, 434)
		Me.FrmLyo.TabIndex = 3
		'
		'BtnLyo
		'
		Me.BtnLyo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
		Me.BtnLyo.ColumnCount = 3
		Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
		Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
		Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
		Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
		Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
		Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
		Me.BtnLyo.Location = New System.Drawing.Point(151, 398)
		Me.BtnLyo.Name = "BtnLyo"
		Me.BtnLyo.RowCount = 1
		Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.BtnLyo.Size = New System.Drawing.Size(314, 33)
		Me.BtnLyo.TabIndex = 8
		'
		'ShoHlp
		'
		Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
		Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.ShoHlp.Location = New System.Drawing.Point(211, 3)
		Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
		Me.ShoHlp.Name = "ShoHlp"
		Me.ShoHlp.Size = New System.Drawing.Size(100, 30)
		Me.ShoHlp.TabIndex = 2
		Me.ShoHlp.Text = "Help ..."
		Me.ShoHlp.UseVisualStyleBackColor = True
		'
		'Cancel
		'
		Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Cancel.Location = New System.Drawing.Point(107, 3)
		Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
		Me.Cancel.Name = "Cancel"
		Me.Cancel.Size = New System.Drawing.Size(98, 30)
		Me.Cancel.TabIndex = 1
		Me.Cancel.Text = "Cancel"
		Me.Cancel.UseVisualStyleBackColor = True
		'
		'Accept
		'
		Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Accept.Location = New System.Drawing.Point(3, 3)
		Me.Accept.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
		Me.Accept.Name = "Accept"
		Me.Accept.Size = New System.Drawing.Size(98, 30)
		Me.Accept.TabIndex = 0
		Me.Accept.Text = "OK"
		Me.Accept.UseVisualStyleBackColor = True
		'
		'SplCon
		'
		Me.SplCon.Dock = System.Windows.Forms.DockStyle.Fill
		Me.SplCon.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
		Me.SplCon.Location = New System.Drawing.Point(0, 0)
		Me.SplCon.Margin = New System.Windows.Forms.Padding(0)
		Me.SplCon.Name = "SplCon"
		'
		'SplCon.Panel1
		'
		Me.SplCon.Panel1.Controls.Add(Me.OrdFrm)
		'
		'SplCon.Panel2
		'
		Me.SplCon.Panel2.Controls.Add(Me.PrcFrm)
		Me.SplCon.Size = New System.Drawing.Size(616, 395)
		Me.SplCon.SplitterDistance = 275
		Me.SplCon.SplitterWidth = 6
		Me.SplCon.TabIndex = 9
		'
		'DisOrderByLayer
		'
		Me.AcceptButton = Me.Accept
		Me.CancelButton = Me.Cancel
		Me.ClientSize = New System.Drawing.Size(628, 446)
		Me.Controls.Add(Me.FrmLyo)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(590, 225)
		Me.Name = "DisOrderByLayer"
		Me.Padding = New System.Windows.Forms.Padding(6)
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "DrawOrder by Layer"
		Me.PrcFrm.ResumeLayout(False)
		Me.PrcFrm.PerformLayout()
		Me.PrcBar.ResumeLayout(False)
		Me.PrcBar.PerformLayout()
		Me.OrdFrm.ResumeLayout(False)
		Me.OrdFrm.PerformLayout()
		Me.OrdBar.ResumeLayout(False)
		Me.OrdBar.PerformLayout()
		Me.FrmLyo.ResumeLayout(False)
		Me.BtnLyo.ResumeLayout(False)
		Me.SplCon.Panel1.ResumeLayout(False)
		Me.SplCon.Panel2.ResumeLayout(False)
		Me.SplCon.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents PrcFrm As System.Windows.Forms.GroupBox
	Friend WithEvents LayLst As System.Windows.Forms.CheckedListBox
	Friend WithEvents PrcBar As System.Windows.Forms.ToolStrip
	Friend WithEvents MovUpp As System.Windows.Forms.ToolStripButton
	Friend WithEvents MovDnn As System.Windows.Forms.ToolStripButton
	Friend WithEvents SelAll As System.Windows.Forms.ToolStripButton
	Friend WithEvents SelNon As System.Windows.Forms.ToolStripButton
	Friend WithEvents OrdFrm As System.Windows.Forms.GroupBox
	Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents ShoHlp As System.Windows.Forms.Button
	Friend WithEvents Cancel As System.Windows.Forms.Button
	Friend WithEvents Accept As System.Windows.Forms.Button
	Friend WithEvents SplCon As System.Windows.Forms.SplitContainer
	Friend WithEvents OrdLst As System.Windows.Forms.ListBox
	Friend WithEvents OrdSav As System.Windows.Forms.ToolStripButton
	Friend WithEvents PrcOne As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents LaySrt As System.Windows.Forms.ToolStripButton
	Friend WithEvents PrcTwo As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents OrdBar As System.Windows.Forms.ToolStrip
	Friend WithEvents OrdAdd As System.Windows.Forms.ToolStripButton
	Friend WithEvents OrdDel As System.Windows.Forms.ToolStripButton
	Friend WithEvents OrdOne As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents CnvOld As System.Windows.Forms.ToolStripButton
	Friend WithEvents AddNam As System.Windows.Forms.ToolStripTextBox
	Friend WithEvents LayRev As System.Windows.Forms.ToolStripButton
	Friend WithEvents LayInv As System.Windows.Forms.ToolStripButton
	Friend WithEvents OrdCpy As System.Windows.Forms.ToolStripButton
	Friend WithEvents LayScn As System.Windows.Forms.ToolStripButton
	Friend WithEvents MovTop As System.Windows.Forms.ToolStripButton
	Friend WithEvents MovBot As System.Windows.Forms.ToolStripButton
	Friend WithEvents OrdRen As System.Windows.Forms.ToolStripButton
End Class

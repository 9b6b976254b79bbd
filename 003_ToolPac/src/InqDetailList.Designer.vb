<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InqDetailList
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
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InqDetailList))
      Me.SplCon = New System.Windows.Forms.SplitContainer()
      Me.ExcFrm = New System.Windows.Forms.GroupBox()
      Me.ExcPan = New System.Windows.Forms.Panel()
      Me.ExcLst = New System.Windows.Forms.TextBox()
      Me.SelTbr = New System.Windows.Forms.ToolStrip()
      Me.ObjSel = New System.Windows.Forms.ToolStripButton()
      Me.ResFrm = New System.Windows.Forms.GroupBox()
      Me.ResPan = New System.Windows.Forms.Panel()
      Me.WebWin = New System.Windows.Forms.WebBrowser()
      Me.ResTbr = New System.Windows.Forms.ToolStrip()
      Me.TooSav = New System.Windows.Forms.ToolStripButton()
      Me.TooPrt = New System.Windows.Forms.ToolStripButton()
      Me.TooPre = New System.Windows.Forms.ToolStripButton()
      Me.TooSep = New System.Windows.Forms.ToolStripSeparator()
      Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
      Me.TbrMtx = New System.Windows.Forms.ToolStripButton()
      Me.TbrExl = New System.Windows.Forms.ToolStripButton()
      Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
      Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
      Me.HtmFnt = New System.Windows.Forms.ToolStripComboBox()
      Me.HtmSiz = New System.Windows.Forms.ToolStripComboBox()
      Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
      Me.SplCon.Panel1.SuspendLayout()
      Me.SplCon.Panel2.SuspendLayout()
      Me.SplCon.SuspendLayout()
      Me.ExcFrm.SuspendLayout()
      Me.ExcPan.SuspendLayout()
      Me.SelTbr.SuspendLayout()
      Me.ResFrm.SuspendLayout()
      Me.ResPan.SuspendLayout()
      Me.ResTbr.SuspendLayout()
      Me.SuspendLayout()
      '
      'SplCon
      '
      Me.SplCon.Dock = System.Windows.Forms.DockStyle.Fill
      Me.SplCon.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
      Me.SplCon.Location = New System.Drawing.Point(0, 0)
      Me.SplCon.Name = "SplCon"
      '
      'SplCon.Panel1
      '
      Me.SplCon.Panel1.Controls.Add(Me.ExcFrm)
      Me.SplCon.Panel1.Controls.Add(Me.SelTbr)
      '
      'SplCon.Panel2
      '
      Me.SplCon.Panel2.Controls.Add(Me.ResFrm)
      Me.SplCon.Panel2.Controls.Add(Me.ResTbr)
      Me.SplCon.Size = New System.Drawing.Size(739, 398)
      Me.SplCon.SplitterDistance = 180
      Me.SplCon.TabIndex = 0
      '
      'ExcFrm
      '
      Me.ExcFrm.Controls.Add(Me.ExcPan)
      Me.ExcFrm.Dock = System.Windows.Forms.DockStyle.Fill
      Me.ExcFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.ExcFrm.Location = New System.Drawing.Point(0, 25)
      Me.ExcFrm.Name = "ExcFrm"
      Me.ExcFrm.Padding = New System.Windows.Forms.Padding(6)
      Me.ExcFrm.Size = New System.Drawing.Size(180, 373)
      Me.ExcFrm.TabIndex = 7
      Me.ExcFrm.TabStop = False
      Me.ExcFrm.Text = "Exclude"
      '
      'ExcPan
      '
      Me.ExcPan.BackColor = System.Drawing.SystemColors.Window
      Me.ExcPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.ExcPan.Controls.Add(Me.ExcLst)
      Me.ExcPan.Dock = System.Windows.Forms.DockStyle.Fill
      Me.ExcPan.Location = New System.Drawing.Point(6, 19)
      Me.ExcPan.Name = "ExcPan"
      Me.ExcPan.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
      Me.ExcPan.Size = New System.Drawing.Size(168, 348)
      Me.ExcPan.TabIndex = 6
      '
      'ExcLst
      '
      Me.ExcLst.BorderStyle = System.Windows.Forms.BorderStyle.None
      Me.ExcLst.Dock = System.Windows.Forms.DockStyle.Fill
      Me.ExcLst.Location = New System.Drawing.Point(3, 0)
      Me.ExcLst.Multiline = True
      Me.ExcLst.Name = "ExcLst"
      Me.ExcLst.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
      Me.ExcLst.Size = New System.Drawing.Size(161, 344)
      Me.ExcLst.TabIndex = 5
      '
      'SelTbr
      '
      Me.SelTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
      Me.SelTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ObjSel})
      Me.SelTbr.Location = New System.Drawing.Point(0, 0)
      Me.SelTbr.Name = "SelTbr"
      Me.SelTbr.Size = New System.Drawing.Size(180, 25)
      Me.SelTbr.TabIndex = 4
      '
      'ObjSel
      '
      Me.ObjSel.Image = CType(resources.GetObject("ObjSel.Image"), System.Drawing.Image)
      Me.ObjSel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
      Me.ObjSel.ImageTransparentColor = System.Drawing.Color.White
      Me.ObjSel.Name = "ObjSel"
      Me.ObjSel.Size = New System.Drawing.Size(101, 22)
      Me.ObjSel.Text = "Select Objects"
      '
      'ResFrm
      '
      Me.ResFrm.Controls.Add(Me.ResPan)
      Me.ResFrm.Dock = System.Windows.Forms.DockStyle.Fill
      Me.ResFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.ResFrm.Location = New System.Drawing.Point(0, 25)
      Me.ResFrm.Name = "ResFrm"
      Me.ResFrm.Padding = New System.Windows.Forms.Padding(6)
      Me.ResFrm.Size = New System.Drawing.Size(555, 373)
      Me.ResFrm.TabIndex = 8
      Me.ResFrm.TabStop = False
      Me.ResFrm.Text = "Results"
      '
      'ResPan
      '
      Me.ResPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.ResPan.Controls.Add(Me.WebWin)
      Me.ResPan.Dock = System.Windows.Forms.DockStyle.Fill
      Me.ResPan.Location = New System.Drawing.Point(6, 19)
      Me.ResPan.Name = "ResPan"
      Me.ResPan.Size = New System.Drawing.Size(543, 348)
      Me.ResPan.TabIndex = 5
      '
      'WebWin
      '
      Me.WebWin.Dock = System.Windows.Forms.DockStyle.Fill
      Me.WebWin.Location = New System.Drawing.Point(0, 0)
      Me.WebWin.MinimumSize = New System.Drawing.Size(20, 20)
      Me.WebWin.Name = "WebWin"
      Me.WebWin.Size = New System.Drawing.Size(539, 344)
      Me.WebWin.TabIndex = 3
      '
      'ResTbr
      '
      Me.ResTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
      Me.ResTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TooSav, Me.TooPrt, Me.TooPre, Me.TooSep, Me.TbrCpy, Me.TbrMtx, Me.TbrExl, Me.TbrWrd, Me.ToolStripSeparator1, Me.HtmFnt, Me.HtmSiz, Me.ShoHlp})
      Me.ResTbr.Location = New System.Drawing.Point(0, 0)
      Me.ResTbr.Name = "ResTbr"
      Me.ResTbr.Size = New System.Drawing.Size(555, 25)
      Me.ResTbr.TabIndex = 4
      '
      'TooSav
      '
      Me.TooSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.TooSav.Image = CType(resources.GetObject("TooSav.Image"), System.Drawing.Image)
      Me.TooSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
      Me.TooSav.ImageTransparentColor = System.Drawing.Color.White
      Me.TooSav.Name = "TooSav"
      Me.TooSav.Size = New System.Drawing.Size(23, 22)
      Me.TooSav.Text = "Save"
      '
      'TooPrt
      '
      Me.TooPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.TooPrt.Image = CType(resources.GetObject("TooPrt.Image"), System.Drawing.Image)
      Me.TooPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
      Me.TooPrt.ImageTransparentColor = System.Drawing.Color.White
      Me.TooPrt.Name = "TooPrt"
      Me.TooPrt.Size = New System.Drawing.Size(23, 22)
      Me.TooPrt.Text = "Print"
      '
      'TooPre
      '
      Me.TooPre.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.TooPre.Image = CType(resources.GetObject("TooPre.Image"), System.Drawing.Image)
      Me.TooPre.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
      Me.TooPre.ImageTransparentColor = System.Drawing.Color.White
      Me.TooPre.Name = "TooPre"
      Me.TooPre.Size = New System.Drawing.Size(23, 22)
      Me.TooPre.Text = "Preview"
      '
      'TooSep
      '
      Me.TooSep.Name = "TooSep"
      Me.TooSep.Size = New System.Drawing.Size(6, 25)
      '
      'TbrCpy
      '
      Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.TbrCpy.Image = CType(resources.GetObject("TbrCpy.Image"), System.Drawing.Image)
      Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.White
      Me.TbrCpy.Name = "TbrCpy"
      Me.TbrCpy.Size = New System.Drawing.Size(23, 22)
      Me.TbrCpy.Text = "Copy to Clipboard"
      '
      'TbrMtx
      '
      Me.TbrMtx.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.TbrMtx.Image = CType(resources.GetObject("TbrMtx.Image"), System.Drawing.Image)
      Me.TbrMtx.ImageTransparentColor = System.Drawing.Color.White
      Me.TbrMtx.Name = "TbrMtx"
      Me.TbrMtx.Size = New System.Drawing.Size(23, 22)
      Me.TbrMtx.Text = "Send to AutoCAD"
      '
      'TbrExl
      '
      Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.TbrExl.Image = CType(resources.GetObject("TbrExl.Image"), System.Drawing.Image)
      Me.TbrExl.ImageTransparentColor = System.Drawing.Color.White
      Me.TbrExl.Name = "TbrExl"
      Me.TbrExl.Size = New System.Drawing.Size(23, 22)
      Me.TbrExl.Text = "Send to Excel"
      '
      'TbrWrd
      '
      Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.TbrWrd.Image = CType(resources.GetObject("TbrWrd.Image"), System.Drawing.Image)
      Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.White
      Me.TbrWrd.Name = "TbrWrd"
      Me.TbrWrd.Size = New System.Drawing.Size(23, 22)
      Me.TbrWrd.Text = "Send to Word"
      '
      'ToolStripSeparator1
      '
      Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
      Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
      '
      'HtmFnt
      '
      Me.HtmFnt.AutoSize = False
      Me.HtmFnt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.HtmFnt.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.HtmFnt.Name = "HtmFnt"
      Me.HtmFnt.Size = New System.Drawing.Size(165, 23)
      '
      'HtmSiz
      '
      Me.HtmSiz.AutoSize = False
      Me.HtmSiz.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.HtmSiz.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.HtmSiz.Items.AddRange(New Object() {"1 (8 pt)", "2 (10 pt)", "3 (12 pt)", "4 (14 pt)", "5 (18 pt)", "6 (24 pt)", "7 (36 pt)"})
      Me.HtmSiz.Name = "HtmSiz"
      Me.HtmSiz.Size = New System.Drawing.Size(75, 23)
      '
      'ShoHlp
      '
      Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.ShoHlp.Image = CType(resources.GetObject("ShoHlp.Image"), System.Drawing.Image)
      Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.White
      Me.ShoHlp.Name = "ShoHlp"
      Me.ShoHlp.Size = New System.Drawing.Size(23, 22)
      Me.ShoHlp.Text = "Help"
      '
      'InqDetailList
      '
      Me.ClientSize = New System.Drawing.Size(739, 398)
      Me.Controls.Add(Me.SplCon)
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "InqDetailList"
      Me.ShowIcon = False
      Me.ShowInTaskbar = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.Text = "ToolPac Object Details"
      Me.SplCon.Panel1.ResumeLayout(False)
      Me.SplCon.Panel1.PerformLayout()
      Me.SplCon.Panel2.ResumeLayout(False)
      Me.SplCon.Panel2.PerformLayout()
      Me.SplCon.ResumeLayout(False)
      Me.ExcFrm.ResumeLayout(False)
      Me.ExcPan.ResumeLayout(False)
      Me.ExcPan.PerformLayout()
      Me.SelTbr.ResumeLayout(False)
      Me.SelTbr.PerformLayout()
      Me.ResFrm.ResumeLayout(False)
      Me.ResPan.ResumeLayout(False)
      Me.ResTbr.ResumeLayout(False)
      Me.ResTbr.PerformLayout()
      Me.ResumeLayout(False)

   End Sub
   Friend WithEvents SplCon As System.Windows.Forms.SplitContainer
   Friend WithEvents ExcLst As System.Windows.Forms.TextBox
   Friend WithEvents SelTbr As System.Windows.Forms.ToolStrip
   Friend WithEvents ObjSel As System.Windows.Forms.ToolStripButton
   Friend WithEvents ResPan As System.Windows.Forms.Panel
   Friend WithEvents WebWin As System.Windows.Forms.WebBrowser
   Friend WithEvents ResTbr As System.Windows.Forms.ToolStrip
   Friend WithEvents TooSav As System.Windows.Forms.ToolStripButton
   Friend WithEvents TooPrt As System.Windows.Forms.ToolStripButton
   Friend WithEvents TooPre As System.Windows.Forms.ToolStripButton
   Friend WithEvents TooSep As System.Windows.Forms.ToolStripSeparator
   Friend WithEvents HtmFnt As System.Windows.Forms.ToolStripComboBox
   Friend WithEvents HtmSiz As System.Windows.Forms.ToolStripComboBox
   Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
   Friend WithEvents ExcPan As System.Windows.Forms.Panel
   Friend WithEvents ExcFrm As System.Windows.Forms.GroupBox
   Friend WithEvents ResFrm As System.Windows.Forms.GroupBox
   Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
   Friend WithEvents TbrMtx As System.Windows.Forms.ToolStripButton
   Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
   Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
   Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
End Class

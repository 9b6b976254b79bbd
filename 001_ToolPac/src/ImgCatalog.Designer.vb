<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImgCatalog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImgCatalog))
        Me.PrcLst = New System.Windows.Forms.ListBox()
        Me.SplCon = New System.Windows.Forms.SplitContainer()
        Me.PrcPan = New System.Windows.Forms.Panel()
        Me.PrcBar = New System.Windows.Forms.ToolStrip()
        Me.PrcNew = New System.Windows.Forms.ToolStripButton()
        Me.PrcAdd = New System.Windows.Forms.ToolStripButton()
        Me.LftOne = New System.Windows.Forms.ToolStripSeparator()
        Me.WidLab = New System.Windows.Forms.ToolStripLabel()
        Me.PreWid = New System.Windows.Forms.ToolStripTextBox()
        Me.LftTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.PrcGen = New System.Windows.Forms.ToolStripButton()
        Me.WebPan = New System.Windows.Forms.Panel()
        Me.WebWin = New System.Windows.Forms.WebBrowser()
        Me.RepTbr = New System.Windows.Forms.ToolStrip()
        Me.TooSav = New System.Windows.Forms.ToolStripButton()
        Me.TooPrt = New System.Windows.Forms.ToolStripButton()
        Me.TooPre = New System.Windows.Forms.ToolStripButton()
        Me.TooSep = New System.Windows.Forms.ToolStripSeparator()
        Me.FntNam = New System.Windows.Forms.ToolStripComboBox()
        Me.FntSiz = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.OptMnu = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ShoBmp = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShoSiz = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShoDat = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShoTim = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShoDim = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShoBit = New System.Windows.Forms.ToolStripMenuItem()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.RetBmp = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.SplCon.Panel1.SuspendLayout()
        Me.SplCon.Panel2.SuspendLayout()
        Me.SplCon.SuspendLayout()
        Me.PrcPan.SuspendLayout()
        Me.PrcBar.SuspendLayout()
        Me.WebPan.SuspendLayout()
        Me.RepTbr.SuspendLayout()
        Me.SuspendLayout()
        '
        'PrcLst
        '
        Me.PrcLst.BackColor = System.Drawing.SystemColors.Window
        Me.PrcLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.PrcLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcLst.Location = New System.Drawing.Point(0, 0)
        Me.PrcLst.Name = "PrcLst"
        Me.PrcLst.Size = New System.Drawing.Size(169, 429)
        Me.PrcLst.TabIndex = 8
        '
        'SplCon
        '
        Me.SplCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplCon.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplCon.Location = New System.Drawing.Point(3, 3)
        Me.SplCon.Name = "SplCon"
        '
        'SplCon.Panel1
        '
        Me.SplCon.Panel1.Controls.Add(Me.PrcPan)
        Me.SplCon.Panel1.Controls.Add(Me.PrcBar)
        '
        'SplCon.Panel2
        '
        Me.SplCon.Panel2.Controls.Add(Me.WebPan)
        Me.SplCon.Panel2.Controls.Add(Me.RepTbr)
        Me.SplCon.Size = New System.Drawing.Size(734, 464)
        Me.SplCon.SplitterDistance = 173
        Me.SplCon.TabIndex = 41
        '
        'PrcPan
        '
        Me.PrcPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrcPan.Controls.Add(Me.PrcLst)
        Me.PrcPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcPan.Location = New System.Drawing.Point(0, 25)
        Me.PrcPan.Name = "PrcPan"
        Me.PrcPan.Size = New System.Drawing.Size(173, 439)
        Me.PrcPan.TabIndex = 1
        '
        'PrcBar
        '
        Me.PrcBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.PrcBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrcNew, Me.PrcAdd, Me.LftOne, Me.WidLab, Me.PreWid, Me.LftTwo, Me.PrcGen})
        Me.PrcBar.Location = New System.Drawing.Point(0, 0)
        Me.PrcBar.Name = "PrcBar"
        Me.PrcBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.PrcBar.Size = New System.Drawing.Size(173, 25)
        Me.PrcBar.TabIndex = 3
        Me.PrcBar.Text = "ToolStrip1"
        '
        'PrcNew
        '
        Me.PrcNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcNew.Image = CType(resources.GetObject("PrcNew.Image"), System.Drawing.Image)
        Me.PrcNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcNew.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcNew.Name = "PrcNew"
        Me.PrcNew.Size = New System.Drawing.Size(23, 22)
        Me.PrcNew.Text = "Clear List"
        '
        'PrcAdd
        '
        Me.PrcAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcAdd.Image = CType(resources.GetObject("PrcAdd.Image"), System.Drawing.Image)
        Me.PrcAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcAdd.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcAdd.Name = "PrcAdd"
        Me.PrcAdd.Size = New System.Drawing.Size(23, 22)
        Me.PrcAdd.Text = "Add Files ..."
        '
        'LftOne
        '
        Me.LftOne.Name = "LftOne"
        Me.LftOne.Size = New System.Drawing.Size(6, 25)
        '
        'WidLab
        '
        Me.WidLab.Name = "WidLab"
        Me.WidLab.Size = New System.Drawing.Size(42, 22)
        Me.WidLab.Text = "Width:"
        '
        'PreWid
        '
        Me.PreWid.AutoSize = False
        Me.PreWid.Name = "PreWid"
        Me.PreWid.Size = New System.Drawing.Size(36, 25)
        '
        'LftTwo
        '
        Me.LftTwo.Name = "LftTwo"
        Me.LftTwo.Size = New System.Drawing.Size(6, 25)
        '
        'PrcGen
        '
        Me.PrcGen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcGen.Image = CType(resources.GetObject("PrcGen.Image"), System.Drawing.Image)
        Me.PrcGen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.PrcGen.ImageTransparentColor = System.Drawing.Color.White
        Me.PrcGen.Name = "PrcGen"
        Me.PrcGen.Size = New System.Drawing.Size(23, 22)
        Me.PrcGen.Text = "Process List"
        '
        'WebPan
        '
        Me.WebPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.WebPan.Controls.Add(Me.WebWin)
        Me.WebPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebPan.Location = New System.Drawing.Point(0, 25)
        Me.WebPan.Name = "WebPan"
        Me.WebPan.Size = New System.Drawing.Size(557, 439)
        Me.WebPan.TabIndex = 3
        '
        'WebWin
        '
        Me.WebWin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebWin.Location = New System.Drawing.Point(0, 0)
        Me.WebWin.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebWin.Name = "WebWin"
        Me.WebWin.Size = New System.Drawing.Size(553, 435)
        Me.WebWin.TabIndex = 0
        '
        'RepTbr
        '
        Me.RepTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.RepTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TooSav, Me.TooPrt, Me.TooPre, Me.TooSep, Me.FntNam, Me.FntSiz, Me.ToolStripSeparator1, Me.OptMnu, Me.ShoHlp})
        Me.RepTbr.Location = New System.Drawing.Point(0, 0)
        Me.RepTbr.Name = "RepTbr"
        Me.RepTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.RepTbr.Size = New System.Drawing.Size(557, 25)
        Me.RepTbr.TabIndex = 4
        Me.RepTbr.Text = "ToolStrip1"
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
        'FntNam
        '
        Me.FntNam.AutoSize = False
        Me.FntNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FntNam.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FntNam.Name = "FntNam"
        Me.FntNam.Size = New System.Drawing.Size(165, 23)
        Me.FntNam.ToolTipText = "Font Name"
        '
        'FntSiz
        '
        Me.FntSiz.AutoSize = False
        Me.FntSiz.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FntSiz.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FntSiz.Items.AddRange(New Object() {"1 (8 pt)", "2 (10 pt)", "3 (12 pt)", "4 (14 pt)", "5 (18 pt)", "6 (24 pt)", "7 (36 pt)"})
        Me.FntSiz.Name = "FntSiz"
        Me.FntSiz.Size = New System.Drawing.Size(75, 23)
        Me.FntSiz.ToolTipText = "Font Size"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'OptMnu
        '
        Me.OptMnu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShoBmp, Me.ShoSiz, Me.ShoDat, Me.ShoTim, Me.ShoDim, Me.ShoBit, Me.SepOne, Me.RetBmp})
        Me.OptMnu.Image = CType(resources.GetObject("OptMnu.Image"), System.Drawing.Image)
        Me.OptMnu.ImageTransparentColor = System.Drawing.Color.White
        Me.OptMnu.Name = "OptMnu"
        Me.OptMnu.Size = New System.Drawing.Size(78, 22)
        Me.OptMnu.Text = "Options"
        '
        'ShoBmp
        '
        Me.ShoBmp.Checked = True
        Me.ShoBmp.CheckOnClick = True
        Me.ShoBmp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShoBmp.Name = "ShoBmp"
        Me.ShoBmp.Size = New System.Drawing.Size(153, 22)
        Me.ShoBmp.Text = "Preview"
        '
        'ShoSiz
        '
        Me.ShoSiz.Checked = True
        Me.ShoSiz.CheckOnClick = True
        Me.ShoSiz.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShoSiz.Name = "ShoSiz"
        Me.ShoSiz.Size = New System.Drawing.Size(153, 22)
        Me.ShoSiz.Text = "Size"
        '
        'ShoDat
        '
        Me.ShoDat.Checked = True
        Me.ShoDat.CheckOnClick = True
        Me.ShoDat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShoDat.Name = "ShoDat"
        Me.ShoDat.Size = New System.Drawing.Size(153, 22)
        Me.ShoDat.Text = "Date"
        '
        'ShoTim
        '
        Me.ShoTim.Checked = True
        Me.ShoTim.CheckOnClick = True
        Me.ShoTim.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShoTim.Name = "ShoTim"
        Me.ShoTim.Size = New System.Drawing.Size(153, 22)
        Me.ShoTim.Text = "Time"
        '
        'ShoDim
        '
        Me.ShoDim.Checked = True
        Me.ShoDim.CheckOnClick = True
        Me.ShoDim.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShoDim.Name = "ShoDim"
        Me.ShoDim.Size = New System.Drawing.Size(153, 22)
        Me.ShoDim.Text = "Dimensions"
        '
        'ShoBit
        '
        Me.ShoBit.CheckOnClick = True
        Me.ShoBit.Name = "ShoBit"
        Me.ShoBit.Size = New System.Drawing.Size(153, 22)
        Me.ShoBit.Text = "Bit Depth"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(150, 6)
        '
        'RetBmp
        '
        Me.RetBmp.CheckOnClick = True
        Me.RetBmp.Name = "RetBmp"
        Me.RetBmp.Size = New System.Drawing.Size(153, 22)
        Me.RetBmp.Text = "Retain Bitmaps"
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
        'ImgCatalog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(740, 470)
        Me.Controls.Add(Me.SplCon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(625, 375)
        Me.Name = "ImgCatalog"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Image Catalog"
        Me.SplCon.Panel1.ResumeLayout(False)
        Me.SplCon.Panel1.PerformLayout()
        Me.SplCon.Panel2.ResumeLayout(False)
        Me.SplCon.Panel2.PerformLayout()
        Me.SplCon.ResumeLayout(False)
        Me.PrcPan.ResumeLayout(False)
        Me.PrcBar.ResumeLayout(False)
        Me.PrcBar.PerformLayout()
        Me.WebPan.ResumeLayout(False)
        Me.RepTbr.ResumeLayout(False)
        Me.RepTbr.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents PrcLst As System.Windows.Forms.ListBox
    Friend WithEvents SplCon As System.Windows.Forms.SplitContainer
    Friend WithEvents PrcPan As System.Windows.Forms.Panel
    Friend WithEvents WebPan As System.Windows.Forms.Panel
    Friend WithEvents WebWin As System.Windows.Forms.WebBrowser
    Friend WithEvents PrcBar As System.Windows.Forms.ToolStrip
    Friend WithEvents PrcNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcGen As System.Windows.Forms.ToolStripButton
    Friend WithEvents RepTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents TooSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TooPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents TooPre As System.Windows.Forms.ToolStripButton
    Friend WithEvents TooSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FntNam As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents FntSiz As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents OptMnu As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ShoBmp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShoBit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShoDat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShoTim As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShoSiz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ShoDim As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RetBmp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LftOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents WidLab As System.Windows.Forms.ToolStripLabel
    Friend WithEvents PreWid As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents LftTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
End Class

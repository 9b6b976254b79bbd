<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlDataReport
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CtlDataReport))
        Me.TopBar = New System.Windows.Forms.ToolStrip()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.TbrExp = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrPre = New System.Windows.Forms.ToolStripButton()
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrMtx = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.SepThr = New System.Windows.Forms.ToolStripSeparator()
        Me.HtmBrd = New System.Windows.Forms.ToolStripButton()
        Me.HtmFnt = New System.Windows.Forms.ToolStripComboBox()
        Me.HtmSiz = New System.Windows.Forms.ToolStripComboBox()
        Me.HtmPad = New System.Windows.Forms.ToolStripComboBox()
        Me.SepFou = New System.Windows.Forms.ToolStripSeparator()
        Me.NumDec = New System.Windows.Forms.ToolStripComboBox()
        Me.UseCom = New System.Windows.Forms.ToolStripButton()
        Me.TbrHlp = New System.Windows.Forms.ToolStripButton()
        Me.WebPan = New System.Windows.Forms.Panel()
        Me.WebWin = New System.Windows.Forms.WebBrowser()
        Me.TbrBro = New System.Windows.Forms.ToolStripButton()
        Me.TopBar.SuspendLayout()
        Me.WebPan.SuspendLayout()
        Me.SuspendLayout()
        '
        'TopBar
        '
        Me.TopBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TopBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrSav, Me.TbrExp, Me.TbrBro, Me.SepOne, Me.TbrPre, Me.TbrPrt, Me.SepTwo, Me.TbrCpy, Me.TbrMtx, Me.TbrExl, Me.TbrWrd, Me.SepThr, Me.HtmBrd, Me.HtmFnt, Me.HtmSiz, Me.HtmPad, Me.SepFou, Me.NumDec, Me.UseCom, Me.TbrHlp})
        Me.TopBar.Location = New System.Drawing.Point(0, 0)
        Me.TopBar.Name = "TopBar"
        Me.TopBar.Padding = New System.Windows.Forms.Padding(0, 1, 1, 3)
        Me.TopBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TopBar.Size = New System.Drawing.Size(790, 27)
        Me.TopBar.TabIndex = 6
        '
        'TbrSav
        '
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = CType(resources.GetObject("TbrSav.Image"), System.Drawing.Image)
        Me.TbrSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(23, 20)
        Me.TbrSav.Text = "Save to File"
        '
        'TbrExp
        '
        Me.TbrExp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExp.Image = CType(resources.GetObject("TbrExp.Image"), System.Drawing.Image)
        Me.TbrExp.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrExp.Name = "TbrExp"
        Me.TbrExp.Size = New System.Drawing.Size(23, 20)
        Me.TbrExp.Text = "Export Data"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 23)
        '
        'TbrPre
        '
        Me.TbrPre.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPre.Image = CType(resources.GetObject("TbrPre.Image"), System.Drawing.Image)
        Me.TbrPre.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrPre.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrPre.Name = "TbrPre"
        Me.TbrPre.Size = New System.Drawing.Size(23, 20)
        Me.TbrPre.Text = "Preview"
        '
        'TbrPrt
        '
        Me.TbrPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPrt.Image = CType(resources.GetObject("TbrPrt.Image"), System.Drawing.Image)
        Me.TbrPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrPrt.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrPrt.Name = "TbrPrt"
        Me.TbrPrt.Size = New System.Drawing.Size(23, 20)
        Me.TbrPrt.Text = "Print"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 23)
        '
        'TbrCpy
        '
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = CType(resources.GetObject("TbrCpy.Image"), System.Drawing.Image)
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(23, 20)
        Me.TbrCpy.Text = "Copy to Clipboard"
        '
        'TbrMtx
        '
        Me.TbrMtx.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrMtx.Image = CType(resources.GetObject("TbrMtx.Image"), System.Drawing.Image)
        Me.TbrMtx.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrMtx.Name = "TbrMtx"
        Me.TbrMtx.Size = New System.Drawing.Size(23, 20)
        Me.TbrMtx.Text = "Send to AutoCAD"
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = CType(resources.GetObject("TbrExl.Image"), System.Drawing.Image)
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(23, 20)
        Me.TbrExl.Text = "Send to Excel"
        '
        'TbrWrd
        '
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = CType(resources.GetObject("TbrWrd.Image"), System.Drawing.Image)
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(23, 20)
        Me.TbrWrd.Text = "Send to Word"
        '
        'SepThr
        '
        Me.SepThr.Name = "SepThr"
        Me.SepThr.Size = New System.Drawing.Size(6, 23)
        '
        'HtmBrd
        '
        Me.HtmBrd.CheckOnClick = True
        Me.HtmBrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HtmBrd.Image = CType(resources.GetObject("HtmBrd.Image"), System.Drawing.Image)
        Me.HtmBrd.ImageTransparentColor = System.Drawing.Color.White
        Me.HtmBrd.Name = "HtmBrd"
        Me.HtmBrd.Size = New System.Drawing.Size(23, 20)
        Me.HtmBrd.Text = "Include Grid Lines"
        '
        'HtmFnt
        '
        Me.HtmFnt.AutoSize = False
        Me.HtmFnt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HtmFnt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HtmFnt.Name = "HtmFnt"
        Me.HtmFnt.Size = New System.Drawing.Size(165, 23)
        Me.HtmFnt.ToolTipText = "Font Name"
        '
        'HtmSiz
        '
        Me.HtmSiz.AutoSize = False
        Me.HtmSiz.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HtmSiz.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HtmSiz.Items.AddRange(New Object() {"1 (8 pt)", "2 (10 pt)", "3 (12 pt)", "4 (14 pt)", "5 (18 pt)", "6 (24 pt)", "7 (36 pt)"})
        Me.HtmSiz.Name = "HtmSiz"
        Me.HtmSiz.Size = New System.Drawing.Size(75, 23)
        Me.HtmSiz.ToolTipText = "Font Size"
        '
        'HtmPad
        '
        Me.HtmPad.AutoSize = False
        Me.HtmPad.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HtmPad.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HtmPad.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me.HtmPad.Name = "HtmPad"
        Me.HtmPad.Size = New System.Drawing.Size(39, 23)
        Me.HtmPad.ToolTipText = "Cell Padding"
        '
        'SepFou
        '
        Me.SepFou.Name = "SepFou"
        Me.SepFou.Size = New System.Drawing.Size(6, 23)
        '
        'NumDec
        '
        Me.NumDec.AutoSize = False
        Me.NumDec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NumDec.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.NumDec.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8"})
        Me.NumDec.Name = "NumDec"
        Me.NumDec.Size = New System.Drawing.Size(45, 23)
        Me.NumDec.ToolTipText = "Decimal Places"
        '
        'UseCom
        '
        Me.UseCom.Checked = True
        Me.UseCom.CheckOnClick = True
        Me.UseCom.CheckState = System.Windows.Forms.CheckState.Checked
        Me.UseCom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.UseCom.Image = CType(resources.GetObject("UseCom.Image"), System.Drawing.Image)
        Me.UseCom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.UseCom.Name = "UseCom"
        Me.UseCom.Size = New System.Drawing.Size(23, 20)
        Me.UseCom.Text = ","
        Me.UseCom.ToolTipText = "Use Commas"
        '
        'TbrHlp
        '
        Me.TbrHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrHlp.Image = CType(resources.GetObject("TbrHlp.Image"), System.Drawing.Image)
        Me.TbrHlp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrHlp.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrHlp.Name = "TbrHlp"
        Me.TbrHlp.Size = New System.Drawing.Size(23, 20)
        Me.TbrHlp.Text = "Help"
        '
        'WebPan
        '
        Me.WebPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.WebPan.Controls.Add(Me.WebWin)
        Me.WebPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebPan.Location = New System.Drawing.Point(0, 27)
        Me.WebPan.Name = "WebPan"
        Me.WebPan.Size = New System.Drawing.Size(790, 492)
        Me.WebPan.TabIndex = 7
        '
        'WebWin
        '
        Me.WebWin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebWin.IsWebBrowserContextMenuEnabled = False
        Me.WebWin.Location = New System.Drawing.Point(0, 0)
        Me.WebWin.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebWin.Name = "WebWin"
        Me.WebWin.Size = New System.Drawing.Size(786, 488)
        Me.WebWin.TabIndex = 3
        '
        'TbrBro
        '
        Me.TbrBro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrBro.Image = CType(resources.GetObject("TbrBro.Image"), System.Drawing.Image)
        Me.TbrBro.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrBro.Name = "TbrBro"
        Me.TbrBro.Size = New System.Drawing.Size(23, 20)
        Me.TbrBro.Text = "Export to Browser"
        '
        'CtlDataReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.WebPan)
        Me.Controls.Add(Me.TopBar)
        Me.Name = "CtlDataReport"
        Me.Size = New System.Drawing.Size(790, 519)
        Me.TopBar.ResumeLayout(False)
        Me.TopBar.PerformLayout()
        Me.WebPan.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TopBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrPre As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HtmFnt As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents HtmSiz As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents NumDec As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents UseCom As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents WebPan As System.Windows.Forms.Panel
    Friend WithEvents WebWin As System.Windows.Forms.WebBrowser
    Friend WithEvents TbrMtx As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepFou As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HtmPad As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents HtmBrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExp As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrBro As System.Windows.Forms.ToolStripButton
End Class

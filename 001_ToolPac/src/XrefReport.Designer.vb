<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XrefReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(XrefReport))
        Me.TopTbr = New System.Windows.Forms.ToolStrip()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.TbrPre = New System.Windows.Forms.ToolStripButton()
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.FntNam = New System.Windows.Forms.ToolStripComboBox()
        Me.FntSiz = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.IncTre = New System.Windows.Forms.ToolStripButton()
        Me.IncGrd = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrHlp = New System.Windows.Forms.ToolStripButton()
        Me.WebPan = New System.Windows.Forms.Panel()
        Me.WebWin = New System.Windows.Forms.WebBrowser()
        Me.TbrClp = New System.Windows.Forms.ToolStripButton()
        Me.TopTbr.SuspendLayout()
        Me.WebPan.SuspendLayout()
        Me.SuspendLayout()
        '
        'TopTbr
        '
        Me.TopTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TopTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrSav, Me.TbrPre, Me.TbrClp, Me.TbrPrt, Me.TbrExl, Me.TbrWrd, Me.ToolStripSeparator2, Me.FntNam, Me.FntSiz, Me.ToolStripSeparator1, Me.IncTre, Me.IncGrd, Me.ToolStripSeparator3, Me.TbrHlp})
        Me.TopTbr.Location = New System.Drawing.Point(3, 0)
        Me.TopTbr.Name = "TopTbr"
        Me.TopTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TopTbr.Size = New System.Drawing.Size(688, 25)
        Me.TopTbr.TabIndex = 0
        Me.TopTbr.Text = "ToolStrip1"
        '
        'TbrSav
        '
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = CType(resources.GetObject("TbrSav.Image"), System.Drawing.Image)
        Me.TbrSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(23, 22)
        Me.TbrSav.Text = "Save to File"
        '
        'TbrPre
        '
        Me.TbrPre.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPre.Image = CType(resources.GetObject("TbrPre.Image"), System.Drawing.Image)
        Me.TbrPre.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrPre.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrPre.Name = "TbrPre"
        Me.TbrPre.Size = New System.Drawing.Size(23, 22)
        Me.TbrPre.Text = "Preview"
        '
        'TbrPrt
        '
        Me.TbrPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPrt.Image = CType(resources.GetObject("TbrPrt.Image"), System.Drawing.Image)
        Me.TbrPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrPrt.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrPrt.Name = "TbrPrt"
        Me.TbrPrt.Size = New System.Drawing.Size(23, 22)
        Me.TbrPrt.Text = "Print"
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = CType(resources.GetObject("TbrExl.Image"), System.Drawing.Image)
        Me.TbrExl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(23, 22)
        Me.TbrExl.Text = "Export to Excel"
        '
        'TbrWrd
        '
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = CType(resources.GetObject("TbrWrd.Image"), System.Drawing.Image)
        Me.TbrWrd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(23, 22)
        Me.TbrWrd.Text = "Export to Word"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'FntNam
        '
        Me.FntNam.AutoSize = False
        Me.FntNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FntNam.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FntNam.Name = "FntNam"
        Me.FntNam.Size = New System.Drawing.Size(165, 21)
        Me.FntNam.ToolTipText = "Font Name"
        '
        'FntSiz
        '
        Me.FntSiz.AutoSize = False
        Me.FntSiz.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FntSiz.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FntSiz.Items.AddRange(New Object() {"1 (8 pt)", "2 (10 pt)", "3 (12 pt)", "4 (14 pt)", "5 (18 pt)", "6 (24 pt)", "7 (36 pt)"})
        Me.FntSiz.Name = "FntSiz"
        Me.FntSiz.Size = New System.Drawing.Size(75, 21)
        Me.FntSiz.ToolTipText = "Font Size"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'IncTre
        '
        Me.IncTre.CheckOnClick = True
        Me.IncTre.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IncTre.Image = CType(resources.GetObject("IncTre.Image"), System.Drawing.Image)
        Me.IncTre.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.IncTre.ImageTransparentColor = System.Drawing.Color.White
        Me.IncTre.Name = "IncTre"
        Me.IncTre.Size = New System.Drawing.Size(23, 22)
        Me.IncTre.ToolTipText = "Include Tree View"
        '
        'IncGrd
        '
        Me.IncGrd.Checked = True
        Me.IncGrd.CheckOnClick = True
        Me.IncGrd.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IncGrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IncGrd.Image = CType(resources.GetObject("IncGrd.Image"), System.Drawing.Image)
        Me.IncGrd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.IncGrd.ImageTransparentColor = System.Drawing.Color.White
        Me.IncGrd.Name = "IncGrd"
        Me.IncGrd.Size = New System.Drawing.Size(23, 22)
        Me.IncGrd.ToolTipText = "Include Grid View"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'TbrHlp
        '
        Me.TbrHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrHlp.Image = CType(resources.GetObject("TbrHlp.Image"), System.Drawing.Image)
        Me.TbrHlp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrHlp.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrHlp.Name = "TbrHlp"
        Me.TbrHlp.Size = New System.Drawing.Size(23, 22)
        Me.TbrHlp.Text = "Help"
        '
        'WebPan
        '
        Me.WebPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.WebPan.Controls.Add(Me.WebWin)
        Me.WebPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebPan.Location = New System.Drawing.Point(3, 25)
        Me.WebPan.Name = "WebPan"
        Me.WebPan.Size = New System.Drawing.Size(688, 539)
        Me.WebPan.TabIndex = 4
        '
        'WebWin
        '
        Me.WebWin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebWin.IsWebBrowserContextMenuEnabled = False
        Me.WebWin.Location = New System.Drawing.Point(0, 0)
        Me.WebWin.Margin = New System.Windows.Forms.Padding(0)
        Me.WebWin.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebWin.Name = "WebWin"
        Me.WebWin.Size = New System.Drawing.Size(684, 535)
        Me.WebWin.TabIndex = 3
        '
        'TbrClp
        '
        Me.TbrClp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrClp.Image = CType(resources.GetObject("TbrClp.Image"), System.Drawing.Image)
        Me.TbrClp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrClp.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrClp.Name = "TbrClp"
        Me.TbrClp.Size = New System.Drawing.Size(23, 22)
        Me.TbrClp.Text = "Copy to Clipboard"
        '
        'XrefReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(694, 567)
        Me.Controls.Add(Me.WebPan)
        Me.Controls.Add(Me.TopTbr)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "XrefReport"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Xref Report"
        Me.TopTbr.ResumeLayout(False)
        Me.TopTbr.PerformLayout()
        Me.WebPan.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TopTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents WebPan As System.Windows.Forms.Panel
    Friend WithEvents WebWin As System.Windows.Forms.WebBrowser
    Friend WithEvents FntNam As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents FntSiz As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrPre As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents IncGrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents IncTre As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrClp As System.Windows.Forms.ToolStripButton
End Class

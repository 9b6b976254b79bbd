<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImgBindSng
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImgBindSng))
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PicPan = New System.Windows.Forms.Panel()
        Me.PicBox = New System.Windows.Forms.PictureBox()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.TopBar = New System.Windows.Forms.ToolStrip()
        Me.ImgOpn = New System.Windows.Forms.ToolStripButton()
        Me.ImgPst = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.BlkFld = New System.Windows.Forms.ToolStripTextBox()
        Me.OptMth = New System.Windows.Forms.ToolStripComboBox()
        Me.ColTol = New System.Windows.Forms.ToolStripComboBox()
        Me.InsTog = New System.Windows.Forms.ToolStripButton()
        Me.DimLab = New System.Windows.Forms.ToolStripLabel()
        Me.TbrInf = New System.Windows.Forms.ToolStripButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ProLbl = New System.Windows.Forms.Label()
        Me.Frame6 = New System.Windows.Forms.GroupBox()
        Me.FrmLyo.SuspendLayout()
        Me.PicPan.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.TopBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.PicPan, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 25)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(630, 425)
        Me.FrmLyo.TabIndex = 13
        '
        'PicPan
        '
        Me.PicPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicPan.Controls.Add(Me.PicBox)
        Me.PicPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicPan.Location = New System.Drawing.Point(3, 3)
        Me.PicPan.Name = "PicPan"
        Me.PicPan.Size = New System.Drawing.Size(624, 378)
        Me.PicPan.TabIndex = 65
        '
        'PicBox
        '
        Me.PicBox.Cursor = System.Windows.Forms.Cursors.Cross
        Me.PicBox.Location = New System.Drawing.Point(0, 0)
        Me.PicBox.Name = "PicBox"
        Me.PicBox.Size = New System.Drawing.Size(194, 137)
        Me.PicBox.TabIndex = 0
        Me.PicBox.TabStop = False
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
        Me.BtnLyo.Location = New System.Drawing.Point(198, 387)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(234, 35)
        Me.BtnLyo.TabIndex = 60
        '
        'Accept
        '
        Me.Accept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.Enabled = False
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
        'TopBar
        '
        Me.TopBar.GripMargin = New System.Windows.Forms.Padding(0)
        Me.TopBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TopBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImgOpn, Me.ImgPst, Me.SepOne, Me.BlkFld, Me.OptMth, Me.ColTol, Me.InsTog, Me.DimLab, Me.TbrInf})
        Me.TopBar.Location = New System.Drawing.Point(0, 0)
        Me.TopBar.Name = "TopBar"
        Me.TopBar.Padding = New System.Windows.Forms.Padding(3, 0, 1, 0)
        Me.TopBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TopBar.Size = New System.Drawing.Size(630, 25)
        Me.TopBar.TabIndex = 14
        '
        'ImgOpn
        '
        Me.ImgOpn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ImgOpn.Image = CType(resources.GetObject("ImgOpn.Image"), System.Drawing.Image)
        Me.ImgOpn.ImageTransparentColor = System.Drawing.Color.White
        Me.ImgOpn.Name = "ImgOpn"
        Me.ImgOpn.Size = New System.Drawing.Size(23, 22)
        Me.ImgOpn.Text = "Open Image File ..."
        '
        'ImgPst
        '
        Me.ImgPst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ImgPst.Image = CType(resources.GetObject("ImgPst.Image"), System.Drawing.Image)
        Me.ImgPst.ImageTransparentColor = System.Drawing.Color.White
        Me.ImgPst.Name = "ImgPst"
        Me.ImgPst.Size = New System.Drawing.Size(23, 22)
        Me.ImgPst.Text = "Paste From Clipboard"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 25)
        '
        'BlkFld
        '
        Me.BlkFld.AutoSize = False
        Me.BlkFld.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BlkFld.Name = "BlkFld"
        Me.BlkFld.Size = New System.Drawing.Size(150, 23)
        Me.BlkFld.ToolTipText = "Block Name"
        '
        'OptMth
        '
        Me.OptMth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OptMth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OptMth.Items.AddRange(New Object() {"Inserts Optimized", "Inserts No Optimization", "Solids No Optimization"})
        Me.OptMth.Name = "OptMth"
        Me.OptMth.Size = New System.Drawing.Size(150, 25)
        '
        'ColTol
        '
        Me.ColTol.AutoSize = False
        Me.ColTol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ColTol.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ColTol.Name = "ColTol"
        Me.ColTol.Size = New System.Drawing.Size(48, 23)
        Me.ColTol.ToolTipText = "Color Tolerance"
        '
        'InsTog
        '
        Me.InsTog.Checked = True
        Me.InsTog.CheckOnClick = True
        Me.InsTog.CheckState = System.Windows.Forms.CheckState.Checked
        Me.InsTog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.InsTog.Image = CType(resources.GetObject("InsTog.Image"), System.Drawing.Image)
        Me.InsTog.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.InsTog.Name = "InsTog"
        Me.InsTog.Size = New System.Drawing.Size(23, 22)
        Me.InsTog.Text = "Insert Block on Close"
        '
        'DimLab
        '
        Me.DimLab.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.DimLab.Name = "DimLab"
        Me.DimLab.Size = New System.Drawing.Size(24, 22)
        Me.DimLab.Text = "0x0"
        '
        'TbrInf
        '
        Me.TbrInf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrInf.Image = CType(resources.GetObject("TbrInf.Image"), System.Drawing.Image)
        Me.TbrInf.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrInf.Name = "TbrInf"
        Me.TbrInf.Size = New System.Drawing.Size(23, 22)
        Me.TbrInf.Text = "Analyze Current Image"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Location = New System.Drawing.Point(134, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 100)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Complete"
        '
        'ProLbl
        '
        Me.ProLbl.BackColor = System.Drawing.SystemColors.Control
        Me.ProLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProLbl.Location = New System.Drawing.Point(3, 0)
        Me.ProLbl.Name = "ProLbl"
        Me.ProLbl.Size = New System.Drawing.Size(39, 22)
        Me.ProLbl.TabIndex = 11
        Me.ProLbl.Text = "0%"
        Me.ProLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Frame6
        '
        Me.Frame6.BackColor = System.Drawing.SystemColors.Control
        Me.Frame6.Location = New System.Drawing.Point(0, 0)
        Me.Frame6.Name = "Frame6"
        Me.Frame6.Size = New System.Drawing.Size(200, 100)
        Me.Frame6.TabIndex = 0
        Me.Frame6.TabStop = False
        '
        'ImgBindSng
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(630, 450)
        Me.Controls.Add(Me.FrmLyo)
        Me.Controls.Add(Me.TopBar)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(250, 250)
        Me.Name = "ImgBindSng"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Image Bind"
        Me.FrmLyo.ResumeLayout(False)
        Me.PicPan.ResumeLayout(False)
        Me.BtnLyo.ResumeLayout(False)
        Me.TopBar.ResumeLayout(False)
        Me.TopBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents TopBar As System.Windows.Forms.ToolStrip
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents ProLbl As System.Windows.Forms.Label
    Friend WithEvents Frame6 As System.Windows.Forms.GroupBox
    Friend WithEvents PicPan As System.Windows.Forms.Panel
    Friend WithEvents PicBox As System.Windows.Forms.PictureBox
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImgOpn As System.Windows.Forms.ToolStripButton
    Friend WithEvents BlkFld As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ImgPst As System.Windows.Forms.ToolStripButton
    Friend WithEvents InsTog As System.Windows.Forms.ToolStripButton
    Friend WithEvents DimLab As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ColTol As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents TbrInf As System.Windows.Forms.ToolStripButton
    Friend WithEvents OptMth As System.Windows.Forms.ToolStripComboBox

End Class

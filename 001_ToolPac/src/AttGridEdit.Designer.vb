<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AttGridEdit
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AttGridEdit))
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.ConMnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MnuAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuOne = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuCpy = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPst = New System.Windows.Forms.ToolStripMenuItem()
        Me.TooBar = New System.Windows.Forms.ToolStrip()
        Me.SelPik = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.Accept = New System.Windows.Forms.ToolStripButton()
        Me.Cancel = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.BlkLab = New System.Windows.Forms.ToolStripLabel()
        Me.BlkNam = New System.Windows.Forms.ToolStripComboBox()
        Me.DefSrt = New System.Windows.Forms.ToolStripComboBox()
        Me.SrtAsc = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ClpCut = New System.Windows.Forms.ToolStripButton()
        Me.ClpCpy = New System.Windows.Forms.ToolStripButton()
        Me.ClpPst = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.StaStr = New System.Windows.Forms.StatusStrip()
        Me.StaLab = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ConMnu.SuspendLayout()
        Me.TooBar.SuspendLayout()
        Me.StaStr.SuspendLayout()
        Me.SuspendLayout()
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.PrcGrd.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.ContextMenuStrip = Me.ConMnu
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(3, 28)
        Me.PrcGrd.Margin = New System.Windows.Forms.Padding(0)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersWidth = 26
        Me.PrcGrd.RowTemplate.Height = 21
        Me.PrcGrd.Size = New System.Drawing.Size(570, 371)
        Me.PrcGrd.TabIndex = 2
        '
        'ConMnu
        '
        Me.ConMnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuAll, Me.MnuOne, Me.MnuCpy, Me.MnuPst})
        Me.ConMnu.Name = "ConMnu"
        Me.ConMnu.Size = New System.Drawing.Size(123, 76)
        '
        'MnuAll
        '
        Me.MnuAll.Image = CType(resources.GetObject("MnuAll.Image"), System.Drawing.Image)
        Me.MnuAll.ImageTransparentColor = System.Drawing.Color.White
        Me.MnuAll.Name = "MnuAll"
        Me.MnuAll.Size = New System.Drawing.Size(122, 22)
        Me.MnuAll.Text = "Select All"
        '
        'MnuOne
        '
        Me.MnuOne.Name = "MnuOne"
        Me.MnuOne.Size = New System.Drawing.Size(119, 6)
        '
        'MnuCpy
        '
        Me.MnuCpy.Image = CType(resources.GetObject("MnuCpy.Image"), System.Drawing.Image)
        Me.MnuCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.MnuCpy.Name = "MnuCpy"
        Me.MnuCpy.Size = New System.Drawing.Size(122, 22)
        Me.MnuCpy.Text = "Copy"
        '
        'MnuPst
        '
        Me.MnuPst.Image = CType(resources.GetObject("MnuPst.Image"), System.Drawing.Image)
        Me.MnuPst.ImageTransparentColor = System.Drawing.Color.White
        Me.MnuPst.Name = "MnuPst"
        Me.MnuPst.Size = New System.Drawing.Size(122, 22)
        Me.MnuPst.Text = "Paste"
        '
        'TooBar
        '
        Me.TooBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelPik, Me.ToolStripSeparator3, Me.Accept, Me.Cancel, Me.ToolStripSeparator6, Me.BlkLab, Me.BlkNam, Me.DefSrt, Me.SrtAsc, Me.ToolStripSeparator2, Me.ClpCut, Me.ClpCpy, Me.ClpPst, Me.ToolStripSeparator4, Me.TbrPrt, Me.TbrExl, Me.TbrWrd, Me.ShoHlp})
        Me.TooBar.Location = New System.Drawing.Point(3, 3)
        Me.TooBar.Name = "TooBar"
        Me.TooBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.TooBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TooBar.Size = New System.Drawing.Size(570, 25)
        Me.TooBar.TabIndex = 0
        '
        'SelPik
        '
        Me.SelPik.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelPik.Image = CType(resources.GetObject("SelPik.Image"), System.Drawing.Image)
        Me.SelPik.ImageTransparentColor = System.Drawing.Color.White
        Me.SelPik.Name = "SelPik"
        Me.SelPik.Size = New System.Drawing.Size(23, 20)
        Me.SelPik.Text = "Select Inserts"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 23)
        '
        'Accept
        '
        Me.Accept.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Accept.Image = CType(resources.GetObject("Accept.Image"), System.Drawing.Image)
        Me.Accept.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Accept.ImageTransparentColor = System.Drawing.Color.White
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(23, 20)
        Me.Accept.Text = "Apply Changes"
        '
        'Cancel
        '
        Me.Cancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Cancel.Image = CType(resources.GetObject("Cancel.Image"), System.Drawing.Image)
        Me.Cancel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Cancel.ImageTransparentColor = System.Drawing.Color.White
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(23, 20)
        Me.Cancel.Text = "Discard Changes"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 23)
        '
        'BlkLab
        '
        Me.BlkLab.Name = "BlkLab"
        Me.BlkLab.Size = New System.Drawing.Size(42, 20)
        Me.BlkLab.Text = " Block:"
        '
        'BlkNam
        '
        Me.BlkNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BlkNam.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BlkNam.Name = "BlkNam"
        Me.BlkNam.Size = New System.Drawing.Size(121, 23)
        Me.BlkNam.Sorted = True
        Me.BlkNam.ToolTipText = "Select Block"
        '
        'DefSrt
        '
        Me.DefSrt.AutoSize = False
        Me.DefSrt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DefSrt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DefSrt.Items.AddRange(New Object() {"Pick", "Vert", "Horz"})
        Me.DefSrt.Name = "DefSrt"
        Me.DefSrt.Size = New System.Drawing.Size(48, 23)
        Me.DefSrt.ToolTipText = "Sort Order"
        '
        'SrtAsc
        '
        Me.SrtAsc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SrtAsc.Image = CType(resources.GetObject("SrtAsc.Image"), System.Drawing.Image)
        Me.SrtAsc.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SrtAsc.ImageTransparentColor = System.Drawing.Color.White
        Me.SrtAsc.Name = "SrtAsc"
        Me.SrtAsc.Size = New System.Drawing.Size(23, 20)
        Me.SrtAsc.Text = "Sort Y-Axis Down"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 23)
        '
        'ClpCut
        '
        Me.ClpCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClpCut.Image = CType(resources.GetObject("ClpCut.Image"), System.Drawing.Image)
        Me.ClpCut.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ClpCut.ImageTransparentColor = System.Drawing.Color.White
        Me.ClpCut.Name = "ClpCut"
        Me.ClpCut.Size = New System.Drawing.Size(23, 20)
        Me.ClpCut.Text = "Cut"
        '
        'ClpCpy
        '
        Me.ClpCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClpCpy.Image = CType(resources.GetObject("ClpCpy.Image"), System.Drawing.Image)
        Me.ClpCpy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ClpCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.ClpCpy.Name = "ClpCpy"
        Me.ClpCpy.Size = New System.Drawing.Size(23, 20)
        Me.ClpCpy.Text = "Copy"
        '
        'ClpPst
        '
        Me.ClpPst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClpPst.Image = CType(resources.GetObject("ClpPst.Image"), System.Drawing.Image)
        Me.ClpPst.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ClpPst.ImageTransparentColor = System.Drawing.Color.White
        Me.ClpPst.Name = "ClpPst"
        Me.ClpPst.Size = New System.Drawing.Size(23, 20)
        Me.ClpPst.Text = "Paste"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 23)
        '
        'TbrPrt
        '
        Me.TbrPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPrt.Image = CType(resources.GetObject("TbrPrt.Image"), System.Drawing.Image)
        Me.TbrPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrPrt.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrPrt.Name = "TbrPrt"
        Me.TbrPrt.Size = New System.Drawing.Size(23, 20)
        Me.TbrPrt.Text = "Print ..."
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = CType(resources.GetObject("TbrExl.Image"), System.Drawing.Image)
        Me.TbrExl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(23, 20)
        Me.TbrExl.Text = "Export to Excel"
        '
        'TbrWrd
        '
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = CType(resources.GetObject("TbrWrd.Image"), System.Drawing.Image)
        Me.TbrWrd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(23, 20)
        Me.TbrWrd.Text = "Export to Word"
        '
        'ShoHlp
        '
        Me.ShoHlp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = CType(resources.GetObject("ShoHlp.Image"), System.Drawing.Image)
        Me.ShoHlp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.White
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(23, 20)
        Me.ShoHlp.Text = "ToolStripButton1"
        '
        'StaStr
        '
        Me.StaStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StaLab})
        Me.StaStr.Location = New System.Drawing.Point(3, 399)
        Me.StaStr.Name = "StaStr"
        Me.StaStr.Size = New System.Drawing.Size(570, 22)
        Me.StaStr.SizingGrip = False
        Me.StaStr.TabIndex = 3
        Me.StaStr.Text = "StatusStrip1"
        '
        'StaLab
        '
        Me.StaLab.Name = "StaLab"
        Me.StaLab.Size = New System.Drawing.Size(555, 17)
        Me.StaLab.Spring = True
        Me.StaLab.Text = "(0) Inserts Shown"
        Me.StaLab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AttGridEdit
        '
        Me.ClientSize = New System.Drawing.Size(576, 424)
        Me.Controls.Add(Me.PrcGrd)
        Me.Controls.Add(Me.StaStr)
        Me.Controls.Add(Me.TooBar)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(430, 275)
        Me.Name = "AttGridEdit"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Attribute Editor"
        Me.ConMnu.ResumeLayout(False)
        Me.TooBar.ResumeLayout(False)
        Me.TooBar.PerformLayout()
        Me.StaStr.ResumeLayout(False)
        Me.StaStr.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TooBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents Cancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ClpCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents ClpCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents ClpPst As System.Windows.Forms.ToolStripButton
    Friend WithEvents Accept As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents BlkLab As System.Windows.Forms.ToolStripLabel
    Friend WithEvents BlkNam As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SrtAsc As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelPik As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StaStr As System.Windows.Forms.StatusStrip
    Friend WithEvents StaLab As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ConMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MnuCpy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuPst As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DefSrt As System.Windows.Forms.ToolStripComboBox
End Class

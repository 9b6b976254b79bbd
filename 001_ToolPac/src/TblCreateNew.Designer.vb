<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TblCreateNew
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TblCreateNew))
        Me.DatFrm = New System.Windows.Forms.GroupBox()
        Me.MainLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.TblTit = New System.Windows.Forms.TextBox()
        Me.TooBar = New System.Windows.Forms.ToolStrip()
        Me.TblPik = New System.Windows.Forms.ToolStripButton()
        Me.TblMak = New System.Windows.Forms.ToolStripButton()
        Me.TblSty = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.TblNew = New System.Windows.Forms.ToolStripButton()
        Me.FilLod = New System.Windows.Forms.ToolStripButton()
        Me.FilSav = New System.Windows.Forms.ToolStripButton()
        Me.TblPrt = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ClpCut = New System.Windows.Forms.ToolStripButton()
        Me.ClpCpy = New System.Windows.Forms.ToolStripButton()
        Me.ClpPst = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.AliLft = New System.Windows.Forms.ToolStripButton()
        Me.AliCen = New System.Windows.Forms.ToolStripButton()
        Me.AliRgt = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.RowDel = New System.Windows.Forms.ToolStripButton()
        Me.RowIns = New System.Windows.Forms.ToolStripButton()
        Me.RowAdd = New System.Windows.Forms.ToolStripButton()
        Me.ColDel = New System.Windows.Forms.ToolStripButton()
        Me.ColIns = New System.Windows.Forms.ToolStripButton()
        Me.ColAdd = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.SrtAsc = New System.Windows.Forms.ToolStripButton()
        Me.SrtDes = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.Help = New System.Windows.Forms.ToolStripButton()
        Me.DatFrm.SuspendLayout()
        Me.MainLayout.SuspendLayout()
        Me.TooBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'DatFrm
        '
        Me.DatFrm.Controls.Add(Me.MainLayout)
        Me.DatFrm.Controls.Add(Me.TooBar)
        Me.DatFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DatFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DatFrm.Location = New System.Drawing.Point(6, 3)
        Me.DatFrm.Name = "DatFrm"
        Me.DatFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.DatFrm.Size = New System.Drawing.Size(746, 597)
        Me.DatFrm.TabIndex = 1
        Me.DatFrm.TabStop = False
        Me.DatFrm.Text = "Table Data"
        '
        'MainLayout
        '
        Me.MainLayout.ColumnCount = 1
        Me.MainLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayout.Controls.Add(Me.PrcGrd, 0, 1)
        Me.MainLayout.Controls.Add(Me.TblTit, 0, 0)
        Me.MainLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainLayout.Location = New System.Drawing.Point(6, 41)
        Me.MainLayout.Name = "MainLayout"
        Me.MainLayout.RowCount = 2
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayout.Size = New System.Drawing.Size(734, 550)
        Me.MainLayout.TabIndex = 3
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
        Me.PrcGrd.ColumnHeadersVisible = False
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(0, 20)
        Me.PrcGrd.Margin = New System.Windows.Forms.Padding(0)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.RowTemplate.Height = 18
        Me.PrcGrd.Size = New System.Drawing.Size(734, 530)
        Me.PrcGrd.TabIndex = 2
        '
        'TblTit
        '
        Me.TblTit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TblTit.Location = New System.Drawing.Point(0, 0)
        Me.TblTit.Margin = New System.Windows.Forms.Padding(0)
        Me.TblTit.Name = "TblTit"
        Me.TblTit.Size = New System.Drawing.Size(734, 20)
        Me.TblTit.TabIndex = 3
        Me.TblTit.Text = "Table Title"
        Me.TblTit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TooBar
        '
        Me.TooBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TblPik, Me.TblMak, Me.TblSty, Me.ToolStripSeparator4, Me.TblNew, Me.FilLod, Me.FilSav, Me.TblPrt, Me.ToolStripSeparator6, Me.ClpCut, Me.ClpCpy, Me.ClpPst, Me.ToolStripSeparator3, Me.AliLft, Me.AliCen, Me.AliRgt, Me.ToolStripSeparator8, Me.RowDel, Me.RowIns, Me.RowAdd, Me.ColDel, Me.ColIns, Me.ColAdd, Me.ToolStripSeparator7, Me.SrtAsc, Me.SrtDes, Me.ToolStripSeparator5, Me.Help})
        Me.TooBar.Location = New System.Drawing.Point(6, 16)
        Me.TooBar.Name = "TooBar"
        Me.TooBar.Padding = New System.Windows.Forms.Padding(0)
        Me.TooBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TooBar.Size = New System.Drawing.Size(734, 25)
        Me.TooBar.TabIndex = 0
        '
        'TblPik
        '
        Me.TblPik.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TblPik.Image = CType(resources.GetObject("TblPik.Image"), System.Drawing.Image)
        Me.TblPik.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TblPik.ImageTransparentColor = System.Drawing.Color.White
        Me.TblPik.Name = "TblPik"
        Me.TblPik.Size = New System.Drawing.Size(23, 22)
        Me.TblPik.Text = "Load from Drawing"
        '
        'TblMak
        '
        Me.TblMak.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TblMak.Image = CType(resources.GetObject("TblMak.Image"), System.Drawing.Image)
        Me.TblMak.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TblMak.ImageTransparentColor = System.Drawing.Color.White
        Me.TblMak.Name = "TblMak"
        Me.TblMak.Size = New System.Drawing.Size(23, 22)
        Me.TblMak.Text = "Create Table"
        '
        'TblSty
        '
        Me.TblSty.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TblSty.Name = "TblSty"
        Me.TblSty.Size = New System.Drawing.Size(121, 25)
        Me.TblSty.Sorted = True
        Me.TblSty.ToolTipText = "Table Style"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'TblNew
        '
        Me.TblNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TblNew.Image = CType(resources.GetObject("TblNew.Image"), System.Drawing.Image)
        Me.TblNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TblNew.ImageTransparentColor = System.Drawing.Color.White
        Me.TblNew.Name = "TblNew"
        Me.TblNew.Size = New System.Drawing.Size(23, 22)
        Me.TblNew.Text = "Clear Grid"
        '
        'FilLod
        '
        Me.FilLod.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FilLod.Image = CType(resources.GetObject("FilLod.Image"), System.Drawing.Image)
        Me.FilLod.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FilLod.ImageTransparentColor = System.Drawing.Color.White
        Me.FilLod.Name = "FilLod"
        Me.FilLod.Size = New System.Drawing.Size(23, 22)
        Me.FilLod.Text = "Load File ..."
        '
        'FilSav
        '
        Me.FilSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FilSav.Image = CType(resources.GetObject("FilSav.Image"), System.Drawing.Image)
        Me.FilSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FilSav.ImageTransparentColor = System.Drawing.Color.White
        Me.FilSav.Name = "FilSav"
        Me.FilSav.Size = New System.Drawing.Size(23, 22)
        Me.FilSav.Text = "Save As ..."
        '
        'TblPrt
        '
        Me.TblPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TblPrt.Image = CType(resources.GetObject("TblPrt.Image"), System.Drawing.Image)
        Me.TblPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TblPrt.ImageTransparentColor = System.Drawing.Color.White
        Me.TblPrt.Name = "TblPrt"
        Me.TblPrt.Size = New System.Drawing.Size(23, 22)
        Me.TblPrt.Text = "Print ..."
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'ClpCut
        '
        Me.ClpCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClpCut.Image = CType(resources.GetObject("ClpCut.Image"), System.Drawing.Image)
        Me.ClpCut.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ClpCut.ImageTransparentColor = System.Drawing.Color.White
        Me.ClpCut.Name = "ClpCut"
        Me.ClpCut.Size = New System.Drawing.Size(23, 22)
        Me.ClpCut.Text = "Cut"
        '
        'ClpCpy
        '
        Me.ClpCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClpCpy.Image = CType(resources.GetObject("ClpCpy.Image"), System.Drawing.Image)
        Me.ClpCpy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ClpCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.ClpCpy.Name = "ClpCpy"
        Me.ClpCpy.Size = New System.Drawing.Size(23, 22)
        Me.ClpCpy.Text = "Copy"
        '
        'ClpPst
        '
        Me.ClpPst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClpPst.Image = CType(resources.GetObject("ClpPst.Image"), System.Drawing.Image)
        Me.ClpPst.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ClpPst.ImageTransparentColor = System.Drawing.Color.White
        Me.ClpPst.Name = "ClpPst"
        Me.ClpPst.Size = New System.Drawing.Size(23, 22)
        Me.ClpPst.Text = "Paste"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'AliLft
        '
        Me.AliLft.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AliLft.Image = CType(resources.GetObject("AliLft.Image"), System.Drawing.Image)
        Me.AliLft.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AliLft.ImageTransparentColor = System.Drawing.Color.White
        Me.AliLft.Name = "AliLft"
        Me.AliLft.Size = New System.Drawing.Size(23, 22)
        Me.AliLft.Text = "Align Left"
        '
        'AliCen
        '
        Me.AliCen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AliCen.Image = CType(resources.GetObject("AliCen.Image"), System.Drawing.Image)
        Me.AliCen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AliCen.ImageTransparentColor = System.Drawing.Color.White
        Me.AliCen.Name = "AliCen"
        Me.AliCen.Size = New System.Drawing.Size(23, 22)
        Me.AliCen.Text = "ToolStripButton1"
        '
        'AliRgt
        '
        Me.AliRgt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AliRgt.Image = CType(resources.GetObject("AliRgt.Image"), System.Drawing.Image)
        Me.AliRgt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AliRgt.ImageTransparentColor = System.Drawing.Color.White
        Me.AliRgt.Name = "AliRgt"
        Me.AliRgt.Size = New System.Drawing.Size(23, 22)
        Me.AliRgt.Text = "Align Right"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'RowDel
        '
        Me.RowDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowDel.Image = CType(resources.GetObject("RowDel.Image"), System.Drawing.Image)
        Me.RowDel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RowDel.ImageTransparentColor = System.Drawing.Color.White
        Me.RowDel.Name = "RowDel"
        Me.RowDel.Size = New System.Drawing.Size(23, 22)
        Me.RowDel.Text = "Delete Row"
        '
        'RowIns
        '
        Me.RowIns.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowIns.Image = CType(resources.GetObject("RowIns.Image"), System.Drawing.Image)
        Me.RowIns.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RowIns.ImageTransparentColor = System.Drawing.Color.White
        Me.RowIns.Name = "RowIns"
        Me.RowIns.Size = New System.Drawing.Size(23, 22)
        Me.RowIns.Text = "Insert Row"
        '
        'RowAdd
        '
        Me.RowAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowAdd.Image = CType(resources.GetObject("RowAdd.Image"), System.Drawing.Image)
        Me.RowAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RowAdd.ImageTransparentColor = System.Drawing.Color.White
        Me.RowAdd.Name = "RowAdd"
        Me.RowAdd.Size = New System.Drawing.Size(23, 22)
        Me.RowAdd.Text = "Add Row"
        '
        'ColDel
        '
        Me.ColDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ColDel.Image = CType(resources.GetObject("ColDel.Image"), System.Drawing.Image)
        Me.ColDel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ColDel.ImageTransparentColor = System.Drawing.Color.White
        Me.ColDel.Name = "ColDel"
        Me.ColDel.Size = New System.Drawing.Size(23, 22)
        Me.ColDel.Text = "Delete Column"
        '
        'ColIns
        '
        Me.ColIns.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ColIns.Image = CType(resources.GetObject("ColIns.Image"), System.Drawing.Image)
        Me.ColIns.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ColIns.ImageTransparentColor = System.Drawing.Color.White
        Me.ColIns.Name = "ColIns"
        Me.ColIns.Size = New System.Drawing.Size(23, 22)
        Me.ColIns.Text = "Insert Column"
        '
        'ColAdd
        '
        Me.ColAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ColAdd.Image = CType(resources.GetObject("ColAdd.Image"), System.Drawing.Image)
        Me.ColAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ColAdd.ImageTransparentColor = System.Drawing.Color.White
        Me.ColAdd.Name = "ColAdd"
        Me.ColAdd.Size = New System.Drawing.Size(23, 22)
        Me.ColAdd.Text = "Add Column"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'SrtAsc
        '
        Me.SrtAsc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SrtAsc.Image = CType(resources.GetObject("SrtAsc.Image"), System.Drawing.Image)
        Me.SrtAsc.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SrtAsc.ImageTransparentColor = System.Drawing.Color.White
        Me.SrtAsc.Name = "SrtAsc"
        Me.SrtAsc.Size = New System.Drawing.Size(23, 22)
        Me.SrtAsc.Text = "Sort"
        '
        'SrtDes
        '
        Me.SrtDes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SrtDes.Image = CType(resources.GetObject("SrtDes.Image"), System.Drawing.Image)
        Me.SrtDes.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SrtDes.ImageTransparentColor = System.Drawing.Color.White
        Me.SrtDes.Name = "SrtDes"
        Me.SrtDes.Size = New System.Drawing.Size(23, 22)
        Me.SrtDes.Text = "Sort Descending"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'Help
        '
        Me.Help.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Help.Image = CType(resources.GetObject("Help.Image"), System.Drawing.Image)
        Me.Help.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Help.ImageTransparentColor = System.Drawing.Color.White
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(23, 22)
        Me.Help.Text = "ToolStripButton1"
        '
        'TblCreateNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(758, 606)
        Me.Controls.Add(Me.DatFrm)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TblCreateNew"
        Me.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Table Editor"
        Me.DatFrm.ResumeLayout(False)
        Me.DatFrm.PerformLayout()
        Me.MainLayout.ResumeLayout(False)
        Me.MainLayout.PerformLayout()
        Me.TooBar.ResumeLayout(False)
        Me.TooBar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DatFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TooBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RowAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ColAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ColDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents Help As System.Windows.Forms.ToolStripButton
    Friend WithEvents TblMak As System.Windows.Forms.ToolStripButton
    Friend WithEvents MainLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TblTit As System.Windows.Forms.TextBox
    Friend WithEvents TblSty As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ClpCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents ClpCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents ClpPst As System.Windows.Forms.ToolStripButton
    Friend WithEvents SrtAsc As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AliLft As System.Windows.Forms.ToolStripButton
    Friend WithEvents AliCen As System.Windows.Forms.ToolStripButton
    Friend WithEvents AliRgt As System.Windows.Forms.ToolStripButton
    Friend WithEvents FilLod As System.Windows.Forms.ToolStripButton
    Friend WithEvents FilSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TblPik As System.Windows.Forms.ToolStripButton
    Friend WithEvents TblPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TblNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SrtDes As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RowIns As System.Windows.Forms.ToolStripButton
    Friend WithEvents ColIns As System.Windows.Forms.ToolStripButton
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DwgImpFilter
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DwgImpFilter))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.FilOpn = New System.Windows.Forms.ToolStripButton()
        Me.TooBar = New System.Windows.Forms.ToolStrip()
        Me.Accept = New System.Windows.Forms.ToolStripButton()
        Me.TbrAll = New System.Windows.Forms.ToolStripButton()
        Me.TbrNon = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ClpCpy = New System.Windows.Forms.ToolStripButton()
        Me.TblPrt = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.StaLab = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TooStr = New System.Windows.Forms.StatusStrip()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.PrcTog = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.FltNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Type = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FltDat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TooBar.SuspendLayout()
        Me.TooStr.SuspendLayout()
        Me.SuspendLayout()
        '
        'ShoHlp
        '
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = CType(resources.GetObject("ShoHlp.Image"), System.Drawing.Image)
        Me.ShoHlp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.White
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(23, 22)
        Me.ShoHlp.Text = "Help ..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'FilOpn
        '
        Me.FilOpn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FilOpn.Image = CType(resources.GetObject("FilOpn.Image"), System.Drawing.Image)
        Me.FilOpn.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FilOpn.ImageTransparentColor = System.Drawing.Color.White
        Me.FilOpn.Name = "FilOpn"
        Me.FilOpn.Size = New System.Drawing.Size(23, 22)
        Me.FilOpn.Text = "Open Drawings ..."
        '
        'TooBar
        '
        Me.TooBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Accept, Me.ToolStripSeparator1, Me.FilOpn, Me.TbrAll, Me.TbrNon, Me.ToolStripSeparator2, Me.ClpCpy, Me.TblPrt, Me.ToolStripSeparator6, Me.ShoHlp})
        Me.TooBar.Location = New System.Drawing.Point(3, 3)
        Me.TooBar.Name = "TooBar"
        Me.TooBar.Padding = New System.Windows.Forms.Padding(0)
        Me.TooBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TooBar.Size = New System.Drawing.Size(690, 25)
        Me.TooBar.TabIndex = 3
        '
        'Accept
        '
        Me.Accept.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Accept.Image = CType(resources.GetObject("Accept.Image"), System.Drawing.Image)
        Me.Accept.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Accept.ImageTransparentColor = System.Drawing.Color.White
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(23, 22)
        Me.Accept.Text = "Create Selected"
        '
        'TbrAll
        '
        Me.TbrAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrAll.Image = CType(resources.GetObject("TbrAll.Image"), System.Drawing.Image)
        Me.TbrAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrAll.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrAll.Name = "TbrAll"
        Me.TbrAll.Size = New System.Drawing.Size(23, 22)
        Me.TbrAll.Text = "Check All"
        '
        'TbrNon
        '
        Me.TbrNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrNon.Image = CType(resources.GetObject("TbrNon.Image"), System.Drawing.Image)
        Me.TbrNon.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrNon.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrNon.Name = "TbrNon"
        Me.TbrNon.Size = New System.Drawing.Size(23, 22)
        Me.TbrNon.Text = "Clear All"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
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
        'TblPrt
        '
        Me.TblPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TblPrt.Image = CType(resources.GetObject("TblPrt.Image"), System.Drawing.Image)
        Me.TblPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TblPrt.ImageTransparentColor = System.Drawing.Color.White
        Me.TblPrt.Name = "TblPrt"
        Me.TblPrt.Size = New System.Drawing.Size(23, 22)
        Me.TblPrt.Text = "Print"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'StaLab
        '
        Me.StaLab.Name = "StaLab"
        Me.StaLab.Size = New System.Drawing.Size(10, 17)
        Me.StaLab.Text = "."
        '
        'TooStr
        '
        Me.TooStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StaLab})
        Me.TooStr.Location = New System.Drawing.Point(3, 387)
        Me.TooStr.Name = "TooStr"
        Me.TooStr.Size = New System.Drawing.Size(690, 22)
        Me.TooStr.SizingGrip = False
        Me.TooStr.TabIndex = 4
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PrcTog, Me.FltNam, Me.Type, Me.FltDat})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle5
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(3, 28)
        Me.PrcGrd.Margin = New System.Windows.Forms.Padding(0)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.RowHeadersWidth = 21
        Me.PrcGrd.RowTemplate.Height = 18
        Me.PrcGrd.Size = New System.Drawing.Size(690, 359)
        Me.PrcGrd.TabIndex = 3
        '
        'PrcTog
        '
        Me.PrcTog.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.PrcTog.FillWeight = 3.0!
        Me.PrcTog.HeaderText = "*"
        Me.PrcTog.Name = "PrcTog"
        Me.PrcTog.Width = 19
        '
        'FltNam
        '
        Me.FltNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.FltNam.FillWeight = 12.0!
        Me.FltNam.HeaderText = "Name"
        Me.FltNam.Name = "FltNam"
        Me.FltNam.ReadOnly = True
        Me.FltNam.Width = 59
        '
        'Type
        '
        Me.Type.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Type.FillWeight = 3.0!
        Me.Type.HeaderText = "Type"
        Me.Type.Name = "Type"
        Me.Type.ReadOnly = True
        Me.Type.Width = 56
        '
        'FltDat
        '
        Me.FltDat.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.FltDat.FillWeight = 20.0!
        Me.FltDat.HeaderText = "Data"
        Me.FltDat.Name = "FltDat"
        Me.FltDat.ReadOnly = True
        '
        'DwgImpFilter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(696, 412)
        Me.Controls.Add(Me.PrcGrd)
        Me.Controls.Add(Me.TooBar)
        Me.Controls.Add(Me.TooStr)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DwgImpFilter"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Layer Filter Import"
        Me.TooBar.ResumeLayout(False)
        Me.TooBar.PerformLayout()
        Me.TooStr.ResumeLayout(False)
        Me.TooStr.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FilOpn As System.Windows.Forms.ToolStripButton
    Friend WithEvents TooBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TblPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ClpCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents StaLab As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TooStr As System.Windows.Forms.StatusStrip
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents Accept As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrcTog As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents FltNam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Type As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FltDat As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

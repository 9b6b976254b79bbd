<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolyEditElev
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PolyEditElev))
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.PlnHnd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ShtCod = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AngTyp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BakPnt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EdtBar = New System.Windows.Forms.ToolStrip()
        Me.TbrSel = New System.Windows.Forms.ToolStripButton()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.TbrSho = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrCmd = New System.Windows.Forms.ToolStripComboBox()
        Me.TbrVal = New System.Windows.Forms.ToolStripTextBox()
        Me.TbrPrc = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrHlp = New System.Windows.Forms.ToolStripButton()
        Me.EdtBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.AllowUserToResizeRows = False
        Me.PrcGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PlnHnd, Me.ShtCod, Me.AngTyp, Me.BakPnt})
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.EnableHeadersVisualStyles = False
        Me.PrcGrd.Location = New System.Drawing.Point(3, 29)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.RowHeadersWidth = 25
        Me.PrcGrd.RowTemplate.Height = 18
        Me.PrcGrd.Size = New System.Drawing.Size(266, 348)
        Me.PrcGrd.TabIndex = 26
        '
        'PlnHnd
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.PlnHnd.DefaultCellStyle = DataGridViewCellStyle2
        Me.PlnHnd.FillWeight = 8.0!
        Me.PlnHnd.HeaderText = "Handle"
        Me.PlnHnd.Name = "PlnHnd"
        Me.PlnHnd.ReadOnly = True
        Me.PlnHnd.Width = 66
        '
        'ShtCod
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "N2"
        Me.ShtCod.DefaultCellStyle = DataGridViewCellStyle3
        Me.ShtCod.FillWeight = 6.0!
        Me.ShtCod.HeaderText = "Area"
        Me.ShtCod.Name = "ShtCod"
        Me.ShtCod.ReadOnly = True
        Me.ShtCod.Width = 54
        '
        'AngTyp
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "N3"
        Me.AngTyp.DefaultCellStyle = DataGridViewCellStyle4
        Me.AngTyp.FillWeight = 6.0!
        Me.AngTyp.HeaderText = "Length"
        Me.AngTyp.Name = "AngTyp"
        Me.AngTyp.ReadOnly = True
        Me.AngTyp.Width = 65
        '
        'BakPnt
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "N2"
        Me.BakPnt.DefaultCellStyle = DataGridViewCellStyle5
        Me.BakPnt.FillWeight = 8.0!
        Me.BakPnt.HeaderText = "Elevation"
        Me.BakPnt.Name = "BakPnt"
        Me.BakPnt.Width = 76
        '
        'EdtBar
        '
        Me.EdtBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.EdtBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrSel, Me.TbrSav, Me.TbrSho, Me.ToolStripSeparator6, Me.TbrCmd, Me.TbrVal, Me.TbrPrc, Me.ToolStripSeparator1, Me.TbrHlp})
        Me.EdtBar.Location = New System.Drawing.Point(3, 3)
        Me.EdtBar.Name = "EdtBar"
        Me.EdtBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.EdtBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.EdtBar.Size = New System.Drawing.Size(266, 26)
        Me.EdtBar.TabIndex = 27
        '
        'TbrSel
        '
        Me.TbrSel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSel.Image = CType(resources.GetObject("TbrSel.Image"), System.Drawing.Image)
        Me.TbrSel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrSel.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrSel.Name = "TbrSel"
        Me.TbrSel.Size = New System.Drawing.Size(23, 20)
        Me.TbrSel.Text = "Select Polylines"
        '
        'TbrSav
        '
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = CType(resources.GetObject("TbrSav.Image"), System.Drawing.Image)
        Me.TbrSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(23, 20)
        Me.TbrSav.Text = "Save Changes"
        '
        'TbrSho
        '
        Me.TbrSho.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSho.Image = CType(resources.GetObject("TbrSho.Image"), System.Drawing.Image)
        Me.TbrSho.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrSho.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrSho.Name = "TbrSho"
        Me.TbrSho.Size = New System.Drawing.Size(23, 20)
        Me.TbrSho.Text = "Zoom Object"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 23)
        '
        'TbrCmd
        '
        Me.TbrCmd.AutoSize = False
        Me.TbrCmd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TbrCmd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TbrCmd.Items.AddRange(New Object() {"Add", "Divide", "Multiply", "Set", "Subtract"})
        Me.TbrCmd.Name = "TbrCmd"
        Me.TbrCmd.Size = New System.Drawing.Size(78, 23)
        '
        'TbrVal
        '
        Me.TbrVal.AutoSize = False
        Me.TbrVal.Name = "TbrVal"
        Me.TbrVal.Size = New System.Drawing.Size(51, 23)
        Me.TbrVal.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TbrPrc
        '
        Me.TbrPrc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPrc.Image = CType(resources.GetObject("TbrPrc.Image"), System.Drawing.Image)
        Me.TbrPrc.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrPrc.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrPrc.Name = "TbrPrc"
        Me.TbrPrc.Size = New System.Drawing.Size(23, 20)
        Me.TbrPrc.Text = "Apply Command"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 23)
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
        'PolyEditElev
        '
        Me.ClientSize = New System.Drawing.Size(272, 380)
        Me.Controls.Add(Me.PrcGrd)
        Me.Controls.Add(Me.EdtBar)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(280, 200)
        Me.Name = "PolyEditElev"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Polyline Edit Elevations"
        Me.EdtBar.ResumeLayout(False)
        Me.EdtBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents EdtBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrSel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents PlnHnd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ShtCod As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AngTyp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BakPnt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TbrCmd As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents TbrVal As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents TbrPrc As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrSho As System.Windows.Forms.ToolStripButton
End Class

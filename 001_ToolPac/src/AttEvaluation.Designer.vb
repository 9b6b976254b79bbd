<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AttEvaluation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AttEvaluation))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TooBar = New System.Windows.Forms.ToolStrip()
        Me.CpyClp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TogCnt = New System.Windows.Forms.ToolStripButton()
        Me.TogSum = New System.Windows.Forms.ToolStripButton()
        Me.TogAvg = New System.Windows.Forms.ToolStripButton()
        Me.TogMin = New System.Windows.Forms.ToolStripButton()
        Me.TogMax = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TogByb = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.NumDec = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me._Block = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Attribute = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Cnt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Sum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Avg = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Min = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Max = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TooBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'TooBar
        '
        Me.TooBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CpyClp, Me.ToolStripSeparator1, Me.TogCnt, Me.TogSum, Me.TogAvg, Me.TogMin, Me.TogMax, Me.ToolStripSeparator2, Me.TogByb, Me.ToolStripSeparator4, Me.NumDec, Me.ToolStripSeparator3, Me.ShoHlp})
        Me.TooBar.Location = New System.Drawing.Point(0, 0)
        Me.TooBar.Name = "TooBar"
        Me.TooBar.Padding = New System.Windows.Forms.Padding(0)
        Me.TooBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TooBar.Size = New System.Drawing.Size(397, 25)
        Me.TooBar.TabIndex = 1
        '
        'CpyClp
        '
        Me.CpyClp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CpyClp.Image = CType(resources.GetObject("CpyClp.Image"), System.Drawing.Image)
        Me.CpyClp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CpyClp.ImageTransparentColor = System.Drawing.Color.White
        Me.CpyClp.Name = "CpyClp"
        Me.CpyClp.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'TogCnt
        '
        Me.TogCnt.Checked = True
        Me.TogCnt.CheckOnClick = True
        Me.TogCnt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TogCnt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TogCnt.Image = CType(resources.GetObject("TogCnt.Image"), System.Drawing.Image)
        Me.TogCnt.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TogCnt.Name = "TogCnt"
        Me.TogCnt.Size = New System.Drawing.Size(30, 22)
        Me.TogCnt.Text = "Cnt"
        '
        'TogSum
        '
        Me.TogSum.Checked = True
        Me.TogSum.CheckOnClick = True
        Me.TogSum.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TogSum.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TogSum.Image = CType(resources.GetObject("TogSum.Image"), System.Drawing.Image)
        Me.TogSum.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TogSum.Name = "TogSum"
        Me.TogSum.Size = New System.Drawing.Size(35, 22)
        Me.TogSum.Text = "Sum"
        '
        'TogAvg
        '
        Me.TogAvg.Checked = True
        Me.TogAvg.CheckOnClick = True
        Me.TogAvg.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TogAvg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TogAvg.Image = CType(resources.GetObject("TogAvg.Image"), System.Drawing.Image)
        Me.TogAvg.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TogAvg.Name = "TogAvg"
        Me.TogAvg.Size = New System.Drawing.Size(32, 22)
        Me.TogAvg.Text = "Avg"
        '
        'TogMin
        '
        Me.TogMin.Checked = True
        Me.TogMin.CheckOnClick = True
        Me.TogMin.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TogMin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TogMin.Image = CType(resources.GetObject("TogMin.Image"), System.Drawing.Image)
        Me.TogMin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TogMin.Name = "TogMin"
        Me.TogMin.Size = New System.Drawing.Size(32, 22)
        Me.TogMin.Text = "Min"
        '
        'TogMax
        '
        Me.TogMax.Checked = True
        Me.TogMax.CheckOnClick = True
        Me.TogMax.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TogMax.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TogMax.Image = CType(resources.GetObject("TogMax.Image"), System.Drawing.Image)
        Me.TogMax.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TogMax.Name = "TogMax"
        Me.TogMax.Size = New System.Drawing.Size(33, 22)
        Me.TogMax.Text = "Max"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'TogByb
        '
        Me.TogByb.CheckOnClick = True
        Me.TogByb.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TogByb.Image = CType(resources.GetObject("TogByb.Image"), System.Drawing.Image)
        Me.TogByb.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TogByb.Name = "TogByb"
        Me.TogByb.Size = New System.Drawing.Size(56, 22)
        Me.TogByb.Text = "By Block"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'NumDec
        '
        Me.NumDec.AutoSize = False
        Me.NumDec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NumDec.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.NumDec.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8"})
        Me.NumDec.Name = "NumDec"
        Me.NumDec.Size = New System.Drawing.Size(45, 23)
        Me.NumDec.ToolTipText = "Decimal Places"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ShoHlp
        '
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = CType(resources.GetObject("ShoHlp.Image"), System.Drawing.Image)
        Me.ShoHlp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.White
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(23, 22)
        Me.ShoHlp.Text = "Show Help"
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._Block, Me._Attribute, Me._Cnt, Me._Sum, Me._Avg, Me._Min, Me._Max})
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle9
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.PrcGrd.Location = New System.Drawing.Point(0, 25)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.RowTemplate.Height = 18
        Me.PrcGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrcGrd.Size = New System.Drawing.Size(397, 516)
        Me.PrcGrd.TabIndex = 2
        '
        '_Block
        '
        Me._Block.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        Me._Block.DefaultCellStyle = DataGridViewCellStyle2
        Me._Block.HeaderText = "Block"
        Me._Block.Name = "_Block"
        '
        '_Attribute
        '
        Me._Attribute.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        Me._Attribute.DefaultCellStyle = DataGridViewCellStyle3
        Me._Attribute.HeaderText = "Attribute"
        Me._Attribute.Name = "_Attribute"
        '
        '_Cnt
        '
        Me._Cnt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me._Cnt.DefaultCellStyle = DataGridViewCellStyle4
        Me._Cnt.HeaderText = "Cnt"
        Me._Cnt.Name = "_Cnt"
        '
        '_Sum
        '
        Me._Sum.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me._Sum.DefaultCellStyle = DataGridViewCellStyle5
        Me._Sum.HeaderText = "Sum"
        Me._Sum.Name = "_Sum"
        '
        '_Avg
        '
        Me._Avg.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me._Avg.DefaultCellStyle = DataGridViewCellStyle6
        Me._Avg.HeaderText = "Avg"
        Me._Avg.Name = "_Avg"
        '
        '_Min
        '
        Me._Min.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me._Min.DefaultCellStyle = DataGridViewCellStyle7
        Me._Min.HeaderText = "Min"
        Me._Min.Name = "_Min"
        '
        '_Max
        '
        Me._Max.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me._Max.DefaultCellStyle = DataGridViewCellStyle8
        Me._Max.HeaderText = "Max"
        Me._Max.Name = "_Max"
        '
        'AttEvaluation
        '
        Me.Controls.Add(Me.PrcGrd)
        Me.Controls.Add(Me.TooBar)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "AttEvaluation"
        Me.Size = New System.Drawing.Size(397, 541)
        Me.TooBar.ResumeLayout(False)
        Me.TooBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TooBar As System.Windows.Forms.ToolStrip
    Friend WithEvents CpyClp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TogSum As System.Windows.Forms.ToolStripButton
    Friend WithEvents TogAvg As System.Windows.Forms.ToolStripButton
    Friend WithEvents TogMin As System.Windows.Forms.ToolStripButton
    Friend WithEvents TogMax As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NumDec As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents TogByb As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _Block As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Attribute As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Cnt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Sum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Avg As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Min As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Max As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TogCnt As System.Windows.Forms.ToolStripButton

End Class

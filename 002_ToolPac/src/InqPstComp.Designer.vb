<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class InqPstComp
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InqPstComp))
        ResFrm = New GroupBox()
        PrcGrd = New DataGridView()
        TooStr = New ToolStrip()
        ToolStripLabel1 = New ToolStripLabel()
        PriLst = New ToolStripComboBox()
        PriLod = New ToolStripButton()
        ToolStripSeparator4 = New ToolStripSeparator()
        ToolStripLabel2 = New ToolStripLabel()
        SecLst = New ToolStripComboBox()
        SecLod = New ToolStripButton()
        ToolStripSeparator2 = New ToolStripSeparator()
        PrcCmp = New ToolStripButton()
        ToolStripSeparator3 = New ToolStripSeparator()
        TbrPrv = New ToolStripButton()
        TbrSav = New ToolStripButton()
        ToolStripSeparator5 = New ToolStripSeparator()
        TbrPrt = New ToolStripButton()
        TbrTbl = New ToolStripButton()
        TbrExl = New ToolStripButton()
        TbrWrd = New ToolStripButton()
        ToolStripSeparator1 = New ToolStripSeparator()
        ShoHlp = New ToolStripButton()
        ResFrm.SuspendLayout()
        TooStr.SuspendLayout()
        SuspendLayout()
        ' 
        ' ResFrm
        ' 
        ResFrm.Controls.Add(PrcGrd)
        ResFrm.Controls.Add(TooStr)
        ResFrm.Dock = DockStyle.Fill
        ResFrm.FlatStyle = FlatStyle.System
        ResFrm.Location = New Point(6, 3)
        ResFrm.Name = "ResFrm"
        ResFrm.Padding = New Padding(6)
        ResFrm.Size = New Size(708, 452)
        ResFrm.TabIndex = 1
        ResFrm.TabStop = False
        ResFrm.Text = "Results"
        ' 
        ' PrcGrd
        ' 
        PrcGrd.AllowUserToAddRows = False
        PrcGrd.AllowUserToDeleteRows = False
        PrcGrd.AllowUserToResizeColumns = False
        PrcGrd.AllowUserToResizeRows = False
        PrcGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        PrcGrd.BorderStyle = BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = SystemColors.Control
        DataGridViewCellStyle1.Font = New Font("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        DataGridViewCellStyle1.ForeColor = SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = DataGridViewTriState.True
        PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        PrcGrd.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = SystemColors.Window
        DataGridViewCellStyle2.Font = New Font("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        DataGridViewCellStyle2.ForeColor = SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = DataGridViewTriState.False
        PrcGrd.DefaultCellStyle = DataGridViewCellStyle2
        PrcGrd.Dock = DockStyle.Fill
        PrcGrd.EditMode = DataGridViewEditMode.EditProgrammatically
        PrcGrd.Location = New Point(6, 45)
        PrcGrd.Name = "PrcGrd"
        PrcGrd.RowHeadersVisible = False
        PrcGrd.RowTemplate.Height = 18
        PrcGrd.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        PrcGrd.Size = New Size(696, 401)
        PrcGrd.TabIndex = 4
        ' 
        ' TooStr
        ' 
        TooStr.GripStyle = ToolStripGripStyle.Hidden
        TooStr.Items.AddRange(New ToolStripItem() {ToolStripLabel1, PriLst, PriLod, ToolStripSeparator4, ToolStripLabel2, SecLst, SecLod, ToolStripSeparator2, PrcCmp, ToolStripSeparator3, TbrPrv, TbrSav, ToolStripSeparator5, TbrPrt, TbrTbl, TbrExl, TbrWrd, ToolStripSeparator1, ShoHlp})
        TooStr.Location = New Point(6, 19)
        TooStr.Name = "TooStr"
        TooStr.Padding = New Padding(0, 0, 0, 3)
        TooStr.RenderMode = ToolStripRenderMode.System
        TooStr.Size = New Size(696, 26)
        TooStr.TabIndex = 3
        TooStr.Text = "ToolStrip1"
        ' 
        ' ToolStripLabel1
        ' 
        ToolStripLabel1.Name = "ToolStripLabel1"
        ToolStripLabel1.Size = New Size(51, 20)
        ToolStripLabel1.Text = "Primary:"
        ' 
        ' PriLst
        ' 
        PriLst.AutoSize = False
        PriLst.DropDownStyle = ComboBoxStyle.DropDownList
        PriLst.FlatStyle = FlatStyle.Standard
        PriLst.Name = "PriLst"
        PriLst.Size = New Size(141, 23)
        PriLst.Sorted = True
        ' 
        ' PriLod
        ' 
        PriLod.DisplayStyle = ToolStripItemDisplayStyle.Image
        PriLod.Image = CType(resources.GetObject("PriLod.Image"), Image)
        PriLod.ImageScaling = ToolStripItemImageScaling.None
        PriLod.ImageTransparentColor = Color.White
        PriLod.Name = "PriLod"
        PriLod.Size = New Size(23, 20)
        PriLod.Text = "Load External File ..."
        ' 
        ' ToolStripSeparator4
        ' 
        ToolStripSeparator4.Name = "ToolStripSeparator4"
        ToolStripSeparator4.Size = New Size(6, 23)
        ' 
        ' ToolStripLabel2
        ' 
        ToolStripLabel2.Name = "ToolStripLabel2"
        ToolStripLabel2.Size = New Size(65, 20)
        ToolStripLabel2.Text = "Secondary:"
        ' 
        ' SecLst
        ' 
        SecLst.AutoSize = False
        SecLst.DropDownStyle = ComboBoxStyle.DropDownList
        SecLst.FlatStyle = FlatStyle.Standard
        SecLst.Name = "SecLst"
        SecLst.Size = New Size(141, 23)
        SecLst.Sorted = True
        ' 
        ' SecLod
        ' 
        SecLod.DisplayStyle = ToolStripItemDisplayStyle.Image
        SecLod.Image = CType(resources.GetObject("SecLod.Image"), Image)
        SecLod.ImageScaling = ToolStripItemImageScaling.None
        SecLod.ImageTransparentColor = Color.White
        SecLod.Name = "SecLod"
        SecLod.Size = New Size(23, 20)
        SecLod.Text = "Load External File ..."
        ' 
        ' ToolStripSeparator2
        ' 
        ToolStripSeparator2.Name = "ToolStripSeparator2"
        ToolStripSeparator2.Size = New Size(6, 23)
        ' 
        ' PrcCmp
        ' 
        PrcCmp.DisplayStyle = ToolStripItemDisplayStyle.Image
        PrcCmp.Image = CType(resources.GetObject("PrcCmp.Image"), Image)
        PrcCmp.ImageScaling = ToolStripItemImageScaling.None
        PrcCmp.ImageTransparentColor = Color.White
        PrcCmp.Name = "PrcCmp"
        PrcCmp.Size = New Size(23, 20)
        PrcCmp.Text = "ToolStripButton2"
        ' 
        ' ToolStripSeparator3
        ' 
        ToolStripSeparator3.Name = "ToolStripSeparator3"
        ToolStripSeparator3.Size = New Size(6, 23)
        ' 
        ' TbrPrv
        ' 
        TbrPrv.DisplayStyle = ToolStripItemDisplayStyle.Image
        TbrPrv.Image = CType(resources.GetObject("TbrPrv.Image"), Image)
        TbrPrv.ImageScaling = ToolStripItemImageScaling.None
        TbrPrv.ImageTransparentColor = Color.White
        TbrPrv.Name = "TbrPrv"
        TbrPrv.Size = New Size(23, 20)
        TbrPrv.Text = "Preview"
        ' 
        ' TbrSav
        ' 
        TbrSav.DisplayStyle = ToolStripItemDisplayStyle.Image
        TbrSav.Image = CType(resources.GetObject("TbrSav.Image"), Image)
        TbrSav.ImageScaling = ToolStripItemImageScaling.None
        TbrSav.ImageTransparentColor = Color.White
        TbrSav.Name = "TbrSav"
        TbrSav.Size = New Size(23, 20)
        TbrSav.Text = "Save"
        ' 
        ' ToolStripSeparator5
        ' 
        ToolStripSeparator5.Name = "ToolStripSeparator5"
        ToolStripSeparator5.Size = New Size(6, 23)
        ' 
        ' TbrPrt
        ' 
        TbrPrt.DisplayStyle = ToolStripItemDisplayStyle.Image
        TbrPrt.Image = CType(resources.GetObject("TbrPrt.Image"), Image)
        TbrPrt.ImageScaling = ToolStripItemImageScaling.None
        TbrPrt.ImageTransparentColor = Color.White
        TbrPrt.Name = "TbrPrt"
        TbrPrt.Size = New Size(23, 20)
        TbrPrt.Text = "Print"
        ' 
        ' TbrTbl
        ' 
        TbrTbl.DisplayStyle = ToolStripItemDisplayStyle.Image
        TbrTbl.Image = CType(resources.GetObject("TbrTbl.Image"), Image)
        TbrTbl.ImageScaling = ToolStripItemImageScaling.None
        TbrTbl.ImageTransparentColor = Color.White
        TbrTbl.Name = "TbrTbl"
        TbrTbl.Size = New Size(23, 20)
        TbrTbl.Text = "Place as Table"
        ' 
        ' TbrExl
        ' 
        TbrExl.DisplayStyle = ToolStripItemDisplayStyle.Image
        TbrExl.Image = CType(resources.GetObject("TbrExl.Image"), Image)
        TbrExl.ImageScaling = ToolStripItemImageScaling.None
        TbrExl.ImageTransparentColor = Color.White
        TbrExl.Name = "TbrExl"
        TbrExl.Size = New Size(23, 20)
        TbrExl.Text = "Export To Excel"
        ' 
        ' TbrWrd
        ' 
        TbrWrd.DisplayStyle = ToolStripItemDisplayStyle.Image
        TbrWrd.Image = CType(resources.GetObject("TbrWrd.Image"), Image)
        TbrWrd.ImageScaling = ToolStripItemImageScaling.None
        TbrWrd.ImageTransparentColor = Color.White
        TbrWrd.Name = "TbrWrd"
        TbrWrd.Size = New Size(23, 20)
        TbrWrd.Text = "Export to Word"
        ' 
        ' ToolStripSeparator1
        ' 
        ToolStripSeparator1.Name = "ToolStripSeparator1"
        ToolStripSeparator1.Size = New Size(6, 23)
        ' 
        ' ShoHlp
        ' 
        ShoHlp.DisplayStyle = ToolStripItemDisplayStyle.Image
        ShoHlp.Image = CType(resources.GetObject("ShoHlp.Image"), Image)
        ShoHlp.ImageScaling = ToolStripItemImageScaling.None
        ShoHlp.ImageTransparentColor = Color.White
        ShoHlp.Name = "ShoHlp"
        ShoHlp.Size = New Size(23, 20)
        ShoHlp.Text = "Help"
        ' 
        ' InqPstComp
        ' 
        ClientSize = New Size(720, 461)
        Controls.Add(ResFrm)
        MaximizeBox = False
        MinimizeBox = False
        MinimumSize = New Size(730, 200)
        Name = "InqPstComp"
        Padding = New Padding(6, 3, 6, 6)
        ShowIcon = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Text = "ToolPac Plot Table Compare"
        ResFrm.ResumeLayout(False)
        ResFrm.PerformLayout()
        TooStr.ResumeLayout(False)
        TooStr.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents ResFrm As GroupBox
    Friend WithEvents PrcGrd As DataGridView
    Friend WithEvents TooStr As ToolStrip
    Friend WithEvents PriLod As ToolStripButton
    Friend WithEvents PriLst As ToolStripComboBox
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents TbrSav As ToolStripButton
    Friend WithEvents TbrPrt As ToolStripButton
    Friend WithEvents TbrTbl As ToolStripButton
    Friend WithEvents TbrExl As ToolStripButton
    Friend WithEvents TbrWrd As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ShoHlp As ToolStripButton
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ToolStripLabel2 As ToolStripLabel
    Friend WithEvents SecLst As ToolStripComboBox
    Friend WithEvents SecLod As ToolStripButton
    Friend WithEvents PrcCmp As ToolStripButton
    Friend WithEvents TbrPrv As ToolStripButton
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
End Class

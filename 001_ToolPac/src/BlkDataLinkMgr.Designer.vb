Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BlkDataLinkMgr
Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BlkDataLinkMgr))
        Me.MainLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.LnkNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BlkNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TagNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TblNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ConStr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TooBar = New System.Windows.Forms.ToolStrip()
        Me.TblNew = New System.Windows.Forms.ToolStripButton()
        Me.RowAdd = New System.Windows.Forms.ToolStripButton()
        Me.SelCon = New System.Windows.Forms.ToolStripButton()
        Me.ExpLnk = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.TblLod = New System.Windows.Forms.ToolStripButton()
        Me.TblSav = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.SepThr = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.MainLayout.SuspendLayout()
        Me.TooBar.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainLayout
        '
        Me.MainLayout.ColumnCount = 1
        Me.MainLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayout.Controls.Add(Me.PrcGrd, 0, 1)
        Me.MainLayout.Controls.Add(Me.TooBar, 0, 0)
        Me.MainLayout.Controls.Add(Me.BtnLyo, 0, 2)
        Me.MainLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainLayout.Location = New System.Drawing.Point(3, 3)
        Me.MainLayout.Name = "MainLayout"
        Me.MainLayout.RowCount = 3
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.MainLayout.Size = New System.Drawing.Size(748, 382)
        Me.MainLayout.TabIndex = 25
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToResizeColumns = False
        Me.PrcGrd.AllowUserToResizeRows = False
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LnkNam, Me.BlkNam, Me.TagNam, Me.TblNam, Me.ConStr})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle4
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(3, 29)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersWidth = 24
        Me.PrcGrd.RowTemplate.Height = 20
        Me.PrcGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.PrcGrd.Size = New System.Drawing.Size(742, 312)
        Me.PrcGrd.TabIndex = 27
        '
        'LnkNam
        '
        Me.LnkNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.LnkNam.HeaderText = "Name"
        Me.LnkNam.Name = "LnkNam"
        Me.LnkNam.Width = 59
        '
        'BlkNam
        '
        Me.BlkNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.BlkNam.HeaderText = "Block"
        Me.BlkNam.Name = "BlkNam"
        Me.BlkNam.Width = 56
        '
        'TagNam
        '
        Me.TagNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.TagNam.HeaderText = "Tag"
        Me.TagNam.Name = "TagNam"
        Me.TagNam.Width = 50
        '
        'TblNam
        '
        Me.TblNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.TblNam.HeaderText = "Table"
        Me.TblNam.Name = "TblNam"
        Me.TblNam.Width = 58
        '
        'ConStr
        '
        Me.ConStr.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ConStr.HeaderText = "Connection String"
        Me.ConStr.Name = "ConStr"
        '
        'TooBar
        '
        Me.TooBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TooBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TblNew, Me.RowAdd, Me.SelCon, Me.ExpLnk, Me.SepOne, Me.TblLod, Me.TblSav, Me.SepTwo, Me.TbrCpy, Me.TbrPrt, Me.TbrTbl, Me.TbrExl, Me.TbrWrd, Me.SepThr, Me.ToolStripButton1})
        Me.TooBar.Location = New System.Drawing.Point(0, 0)
        Me.TooBar.Name = "TooBar"
        Me.TooBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.TooBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TooBar.Size = New System.Drawing.Size(748, 26)
        Me.TooBar.TabIndex = 26
        Me.TooBar.Text = "ToolStrip1"
        '
        'TblNew
        '
        Me.TblNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TblNew.Image = CType(resources.GetObject("TblNew.Image"), System.Drawing.Image)
        Me.TblNew.ImageTransparentColor = System.Drawing.Color.White
        Me.TblNew.Name = "TblNew"
        Me.TblNew.Size = New System.Drawing.Size(23, 20)
        Me.TblNew.Text = "Clear List"
        '
        'RowAdd
        '
        Me.RowAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowAdd.Image = CType(resources.GetObject("RowAdd.Image"), System.Drawing.Image)
        Me.RowAdd.ImageTransparentColor = System.Drawing.Color.White
        Me.RowAdd.Name = "RowAdd"
        Me.RowAdd.Size = New System.Drawing.Size(23, 20)
        Me.RowAdd.Text = "Add Selected File ..."
        '
        'SelCon
        '
        Me.SelCon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelCon.Image = CType(resources.GetObject("SelCon.Image"), System.Drawing.Image)
        Me.SelCon.ImageTransparentColor = System.Drawing.Color.White
        Me.SelCon.Name = "SelCon"
        Me.SelCon.Size = New System.Drawing.Size(23, 20)
        Me.SelCon.Text = "Select Content ..."
        '
        'ExpLnk
        '
        Me.ExpLnk.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExpLnk.Image = CType(resources.GetObject("ExpLnk.Image"), System.Drawing.Image)
        Me.ExpLnk.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ExpLnk.ImageTransparentColor = System.Drawing.Color.White
        Me.ExpLnk.Name = "ExpLnk"
        Me.ExpLnk.Size = New System.Drawing.Size(23, 20)
        Me.ExpLnk.Text = "Export & Link ..."
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 23)
        '
        'TblLod
        '
        Me.TblLod.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TblLod.Image = CType(resources.GetObject("TblLod.Image"), System.Drawing.Image)
        Me.TblLod.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TblLod.ImageTransparentColor = System.Drawing.Color.White
        Me.TblLod.Name = "TblLod"
        Me.TblLod.Size = New System.Drawing.Size(23, 20)
        Me.TblLod.Text = "Load File ..."
        '
        'TblSav
        '
        Me.TblSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TblSav.Image = CType(resources.GetObject("TblSav.Image"), System.Drawing.Image)
        Me.TblSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TblSav.ImageTransparentColor = System.Drawing.Color.White
        Me.TblSav.Name = "TblSav"
        Me.TblSav.Size = New System.Drawing.Size(23, 20)
        Me.TblSav.Text = "Save"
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
        Me.TbrCpy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(23, 20)
        Me.TbrCpy.Text = "Copy to Clipboard"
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
        'TbrTbl
        '
        Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrTbl.Image = CType(resources.GetObject("TbrTbl.Image"), System.Drawing.Image)
        Me.TbrTbl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrTbl.Name = "TbrTbl"
        Me.TbrTbl.Size = New System.Drawing.Size(23, 20)
        Me.TbrTbl.Text = "Place as Table"
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = CType(resources.GetObject("TbrExl.Image"), System.Drawing.Image)
        Me.TbrExl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(23, 20)
        Me.TbrExl.Text = "Export To Excel"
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
        'SepThr
        '
        Me.SepThr.Name = "SepThr"
        Me.SepThr.Size = New System.Drawing.Size(6, 23)
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButton1.Text = "Help"
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(215, 347)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(317, 32)
        Me.BtnLyo.TabIndex = 25
        '
        'Accept
        '
        Me.Accept.BackColor = System.Drawing.SystemColors.Control
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(99, 29)
        Me.Accept.TabIndex = 19
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(108, 3)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(99, 29)
        Me.Cancel.TabIndex = 23
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(213, 3)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(101, 29)
        Me.ShoHlp.TabIndex = 20
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'BlkDataLinkMgr
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(754, 388)
        Me.Controls.Add(Me.MainLayout)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BlkDataLinkMgr"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac DataBlocks Link Manager"
        Me.MainLayout.ResumeLayout(False)
        Me.MainLayout.PerformLayout()
        Me.TooBar.ResumeLayout(False)
        Me.TooBar.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainLayout As Global.System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As Global.System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As Global.System.Windows.Forms.Button
    Public WithEvents Cancel As Global.System.Windows.Forms.Button
    Public WithEvents ShoHlp As Global.System.Windows.Forms.Button
    Friend WithEvents PrcGrd As Global.System.Windows.Forms.DataGridView
    Friend WithEvents TooBar As Global.System.Windows.Forms.ToolStrip
    Friend WithEvents TbrCpy As Global.System.Windows.Forms.ToolStripButton
    Friend WithEvents TblSav As Global.System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrPrt As Global.System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrTbl As Global.System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As Global.System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As Global.System.Windows.Forms.ToolStripButton
    Friend WithEvents SepTwo As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton1 As Global.System.Windows.Forms.ToolStripButton
    Friend WithEvents TblLod As Global.System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TblNew As Global.System.Windows.Forms.ToolStripButton
    Friend WithEvents RowAdd As Global.System.Windows.Forms.ToolStripButton
    Friend WithEvents SepThr As Global.System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelCon As Global.System.Windows.Forms.ToolStripButton
    Friend WithEvents LnkNam As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BlkNam As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TagNam As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TblNam As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ConStr As Global.System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ExpLnk As Global.System.Windows.Forms.ToolStripButton

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DwgHistory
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DwgHistory))
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.RngLst = New System.Windows.Forms.ComboBox()
        Me.BegDat = New System.Windows.Forms.DateTimePicker()
        Me.EndDat = New System.Windows.Forms.DateTimePicker()
        Me.RngApp = New System.Windows.Forms.Button()
        Me.ImgLst = New System.Windows.Forms.ImageList(Me.components)
        Me.HisBar = New System.Windows.Forms.ToolStrip()
        Me.TbrDet = New System.Windows.Forms.ToolStripButton()
        Me.TbrAud = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrPre = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
        Me.TbrHlp = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.PreImg = New System.Windows.Forms.PictureBox()
        Me.FrmLyo.SuspendLayout()
        Me.HisBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 3
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.Controls.Add(Me.PrcGrd, 0, 4)
        Me.FrmLyo.Controls.Add(Me.Label1, 0, 0)
        Me.FrmLyo.Controls.Add(Me.Label2, 0, 1)
        Me.FrmLyo.Controls.Add(Me.Label3, 0, 2)
        Me.FrmLyo.Controls.Add(Me.RngLst, 1, 0)
        Me.FrmLyo.Controls.Add(Me.BegDat, 1, 1)
        Me.FrmLyo.Controls.Add(Me.EndDat, 1, 2)
        Me.FrmLyo.Controls.Add(Me.RngApp, 2, 0)
        Me.FrmLyo.Controls.Add(Me.HisBar, 0, 3)
        Me.FrmLyo.Controls.Add(Me.PreImg, 0, 5)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 6
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(210, 580)
        Me.FrmLyo.TabIndex = 0
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.AllowUserToResizeColumns = False
        Me.PrcGrd.AllowUserToResizeRows = False
        Me.PrcGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.FrmLyo.SetColumnSpan(Me.PrcGrd, 3)
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle4
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.PrcGrd.Location = New System.Drawing.Point(3, 100)
        Me.PrcGrd.MultiSelect = False
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.ReadOnly = True
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.RowTemplate.Height = 20
        Me.PrcGrd.Size = New System.Drawing.Size(204, 331)
        Me.PrcGrd.TabIndex = 6
        Me.PrcGrd.Tag = "Drawing History"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Range:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(3, 24)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 24)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Beginning:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(3, 48)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 24)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Ending:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RngLst
        '
        Me.RngLst.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RngLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RngLst.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RngLst.FormattingEnabled = True
        Me.RngLst.Location = New System.Drawing.Point(63, 3)
        Me.RngLst.Name = "RngLst"
        Me.RngLst.Size = New System.Drawing.Size(117, 21)
        Me.RngLst.TabIndex = 0
        '
        'BegDat
        '
        Me.BegDat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BegDat.CustomFormat = ""
        Me.BegDat.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.BegDat.Location = New System.Drawing.Point(63, 27)
        Me.BegDat.Name = "BegDat"
        Me.BegDat.Size = New System.Drawing.Size(117, 20)
        Me.BegDat.TabIndex = 1
        '
        'EndDat
        '
        Me.EndDat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EndDat.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.EndDat.Location = New System.Drawing.Point(63, 51)
        Me.EndDat.Name = "EndDat"
        Me.EndDat.Size = New System.Drawing.Size(117, 20)
        Me.EndDat.TabIndex = 2
        '
        'RngApp
        '
        Me.RngApp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.RngApp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RngApp.ImageIndex = 0
        Me.RngApp.ImageList = Me.ImgLst
        Me.RngApp.Location = New System.Drawing.Point(186, 25)
        Me.RngApp.Name = "RngApp"
        Me.FrmLyo.SetRowSpan(Me.RngApp, 3)
        Me.RngApp.Size = New System.Drawing.Size(21, 21)
        Me.RngApp.TabIndex = 3
        Me.RngApp.UseVisualStyleBackColor = True
        '
        'ImgLst
        '
        Me.ImgLst.ImageStream = CType(resources.GetObject("ImgLst.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgLst.TransparentColor = System.Drawing.Color.White
        Me.ImgLst.Images.SetKeyName(0, "refresh.bmp")
        '
        'HisBar
        '
        Me.HisBar.BackColor = System.Drawing.Color.Transparent
        Me.FrmLyo.SetColumnSpan(Me.HisBar, 3)
        Me.HisBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.HisBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrDet, Me.TbrAud, Me.ToolStripSeparator2, Me.TbrPre, Me.ToolStripSeparator1, Me.TbrCpy, Me.TbrPrt, Me.TbrHlp, Me.TbrExl, Me.TbrWrd})
        Me.HisBar.Location = New System.Drawing.Point(0, 72)
        Me.HisBar.Name = "HisBar"
        Me.HisBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.HisBar.Size = New System.Drawing.Size(210, 25)
        Me.HisBar.TabIndex = 5
        '
        'TbrDet
        '
        Me.TbrDet.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrDet.Image = CType(resources.GetObject("TbrDet.Image"), System.Drawing.Image)
        Me.TbrDet.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrDet.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrDet.Name = "TbrDet"
        Me.TbrDet.Size = New System.Drawing.Size(23, 22)
        Me.TbrDet.Text = "Show Details ..."
        '
        'TbrAud
        '
        Me.TbrAud.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrAud.Image = CType(resources.GetObject("TbrAud.Image"), System.Drawing.Image)
        Me.TbrAud.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrAud.Name = "TbrAud"
        Me.TbrAud.Size = New System.Drawing.Size(23, 22)
        Me.TbrAud.Text = "Audit List"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'TbrPre
        '
        Me.TbrPre.Checked = True
        Me.TbrPre.CheckOnClick = True
        Me.TbrPre.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TbrPre.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPre.Image = CType(resources.GetObject("TbrPre.Image"), System.Drawing.Image)
        Me.TbrPre.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrPre.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrPre.Name = "TbrPre"
        Me.TbrPre.Size = New System.Drawing.Size(23, 22)
        Me.TbrPre.Text = "Show Preview"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'TbrCpy
        '
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = CType(resources.GetObject("TbrCpy.Image"), System.Drawing.Image)
        Me.TbrCpy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(23, 22)
        Me.TbrCpy.Text = "Copy to Clipboard"
        '
        'TbrPrt
        '
        Me.TbrPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPrt.Image = CType(resources.GetObject("TbrPrt.Image"), System.Drawing.Image)
        Me.TbrPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrPrt.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrPrt.Name = "TbrPrt"
        Me.TbrPrt.Size = New System.Drawing.Size(23, 22)
        Me.TbrPrt.Text = "Print ..."
        '
        'TbrHlp
        '
        Me.TbrHlp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TbrHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrHlp.Image = CType(resources.GetObject("TbrHlp.Image"), System.Drawing.Image)
        Me.TbrHlp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrHlp.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrHlp.Name = "TbrHlp"
        Me.TbrHlp.Size = New System.Drawing.Size(23, 22)
        Me.TbrHlp.Text = "ToolStripButton2"
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = CType(resources.GetObject("TbrExl.Image"), System.Drawing.Image)
        Me.TbrExl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(23, 22)
        Me.TbrExl.Text = "Send to Excel"
        '
        'TbrWrd
        '
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = CType(resources.GetObject("TbrWrd.Image"), System.Drawing.Image)
        Me.TbrWrd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(23, 20)
        Me.TbrWrd.Text = "Send to Word"
        '
        'PreImg
        '
        Me.PreImg.BackColor = System.Drawing.Color.White
        Me.FrmLyo.SetColumnSpan(Me.PreImg, 3)
        Me.PreImg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PreImg.Location = New System.Drawing.Point(3, 437)
        Me.PreImg.Name = "PreImg"
        Me.PreImg.Size = New System.Drawing.Size(204, 140)
        Me.PreImg.TabIndex = 4
        Me.PreImg.TabStop = False
        '
        'DwgHistory
        '
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "DwgHistory"
        Me.Size = New System.Drawing.Size(210, 580)
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.HisBar.ResumeLayout(False)
        Me.HisBar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents RngLst As System.Windows.Forms.ComboBox
    Friend WithEvents BegDat As System.Windows.Forms.DateTimePicker
    Friend WithEvents EndDat As System.Windows.Forms.DateTimePicker
    Friend WithEvents RngApp As System.Windows.Forms.Button
    Friend WithEvents HisBar As System.Windows.Forms.ToolStrip
    Friend WithEvents PreImg As System.Windows.Forms.PictureBox
    Friend WithEvents TbrPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrDet As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrPre As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImgLst As System.Windows.Forms.ImageList
    Friend WithEvents TbrAud As System.Windows.Forms.ToolStripButton

End Class

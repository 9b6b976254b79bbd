<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImgCaptureIns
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImgCaptureIns))
        Me.UseLay = New System.Windows.Forms.ComboBox()
        Me.TarLLX = New System.Windows.Forms.TextBox()
        Me.TarLLY = New System.Windows.Forms.TextBox()
        Me.TarURY = New System.Windows.Forms.TextBox()
        Me.TarURX = New System.Windows.Forms.TextBox()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TarBar = New System.Windows.Forms.ToolStrip()
        Me.TarPik = New System.Windows.Forms.ToolStripButton()
        Me.TarExt = New System.Windows.Forms.ToolStripButton()
        Me.TarLim = New System.Windows.Forms.ToolStripButton()
        Me.TarObj = New System.Windows.Forms.ToolStripButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.VueHgt = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.VueWid = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ResRow = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ResCol = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ResLLX = New System.Windows.Forms.TextBox()
        Me.ResLLY = New System.Windows.Forms.TextBox()
        Me.ResURX = New System.Windows.Forms.TextBox()
        Me.ResURY = New System.Windows.Forms.TextBox()
        Me.FrmPau = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ImgFmt = New System.Windows.Forms.ComboBox()
        Me.BtnLyo.SuspendLayout
        Me.PrmFrm.SuspendLayout
        Me.PrmLyo.SuspendLayout
        Me.TarBar.SuspendLayout
        Me.SuspendLayout
        '
        'UseLay
        '
        Me.UseLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.UseLay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UseLay.FormattingEnabled = true
        Me.UseLay.Location = New System.Drawing.Point(83, 342)
        Me.UseLay.Name = "UseLay"
        Me.UseLay.Size = New System.Drawing.Size(147, 21)
        Me.UseLay.TabIndex = 5
        '
        'TarLLX
        '
        Me.TarLLX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.TarLLX.Location = New System.Drawing.Point(83, 82)
        Me.TarLLX.Name = "TarLLX"
        Me.TarLLX.Size = New System.Drawing.Size(147, 20)
        Me.TarLLX.TabIndex = 1
        '
        'TarLLY
        '
        Me.TarLLY.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.TarLLY.Location = New System.Drawing.Point(83, 108)
        Me.TarLLY.Name = "TarLLY"
        Me.TarLLY.Size = New System.Drawing.Size(147, 20)
        Me.TarLLY.TabIndex = 2
        '
        'TarURY
        '
        Me.TarURY.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.TarURY.Location = New System.Drawing.Point(83, 160)
        Me.TarURY.Name = "TarURY"
        Me.TarURY.Size = New System.Drawing.Size(147, 20)
        Me.TarURY.TabIndex = 4
        '
        'TarURX
        '
        Me.TarURX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.TarURX.Location = New System.Drawing.Point(83, 134)
        Me.TarURX.Name = "TarURX"
        Me.TarURX.Size = New System.Drawing.Size(147, 20)
        Me.TarURX.TabIndex = 3
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Controls.add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.add(Me.Accept, 0, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(26, 431)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.BtnLyo.Size = New System.Drawing.Size(221, 30)
        Me.BtnLyo.TabIndex = 26
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(149, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(69, 24)
        Me.ShoHlp.TabIndex = 5
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = true
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(76, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(67, 24)
        Me.Cancel.TabIndex = 4
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = true
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(67, 24)
        Me.Accept.TabIndex = 3
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = true
        '
        'PrmFrm
        '
        Me.PrmFrm.Controls.add(Me.PrmLyo)
        Me.PrmFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrmFrm.Location = New System.Drawing.Point(6, 6)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Size = New System.Drawing.Size(263, 416)
        Me.PrmFrm.TabIndex = 27
        Me.PrmFrm.TabStop = false
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = true
        Me.PrmLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmLyo.ColumnCount = 3
        Me.PrmLyo.ColumnStyles.add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.PrmLyo.ColumnStyles.add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.Controls.add(Me.TarBar, 2, 3)
        Me.PrmLyo.Controls.add(Me.Label6, 0, 1)
        Me.PrmLyo.Controls.add(Me.VueHgt, 1, 1)
        Me.PrmLyo.Controls.add(Me.Label3, 0, 2)
        Me.PrmLyo.Controls.add(Me.TarURY, 1, 6)
        Me.PrmLyo.Controls.add(Me.VueWid, 1, 2)
        Me.PrmLyo.Controls.add(Me.TarLLY, 1, 4)
        Me.PrmLyo.Controls.add(Me.TarURX, 1, 5)
        Me.PrmLyo.Controls.add(Me.Label4, 0, 3)
        Me.PrmLyo.Controls.add(Me.Label5, 0, 4)
        Me.PrmLyo.Controls.add(Me.TarLLX, 1, 3)
        Me.PrmLyo.Controls.add(Me.Label7, 0, 5)
        Me.PrmLyo.Controls.add(Me.Label8, 0, 6)
        Me.PrmLyo.Controls.add(Me.Label1, 0, 7)
        Me.PrmLyo.Controls.add(Me.ResRow, 1, 7)
        Me.PrmLyo.Controls.add(Me.Label2, 0, 8)
        Me.PrmLyo.Controls.add(Me.ResCol, 1, 8)
        Me.PrmLyo.Controls.add(Me.Label10, 0, 9)
        Me.PrmLyo.Controls.add(Me.Label11, 0, 10)
        Me.PrmLyo.Controls.add(Me.Label12, 0, 11)
        Me.PrmLyo.Controls.add(Me.Label13, 0, 12)
        Me.PrmLyo.Controls.add(Me.ResLLX, 1, 9)
        Me.PrmLyo.Controls.add(Me.ResLLY, 1, 10)
        Me.PrmLyo.Controls.add(Me.ResURX, 1, 11)
        Me.PrmLyo.Controls.add(Me.ResURY, 1, 12)
        Me.PrmLyo.Controls.add(Me.FrmPau, 1, 14)
        Me.PrmLyo.Controls.add(Me.UseLay, 1, 13)
        Me.PrmLyo.Controls.add(Me.Label9, 0, 13)
        Me.PrmLyo.Controls.add(Me.Label14, 0, 0)
        Me.PrmLyo.Controls.add(Me.ImgFmt, 1, 0)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 16
        Me.PrmLyo.RowStyles.add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.PrmLyo.RowStyles.add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20!))
        Me.PrmLyo.Size = New System.Drawing.Size(257, 397)
        Me.PrmLyo.TabIndex = 0
        '
        'TarBar
        '
        Me.TarBar.Dock = System.Windows.Forms.DockStyle.None
        Me.TarBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TarBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TarPik, Me.TarExt, Me.TarLim, Me.TarObj})
        Me.TarBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.TarBar.Location = New System.Drawing.Point(233, 79)
        Me.TarBar.Name = "TarBar"
        Me.TarBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.PrmLyo.SetRowSpan(Me.TarBar, 4)
        Me.TarBar.Size = New System.Drawing.Size(24, 94)
        Me.TarBar.TabIndex = 28
        '
        'TarPik
        '
        Me.TarPik.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TarPik.Image = CType(resources.GetObject("TarPik.Image"),System.Drawing.Image)
        Me.TarPik.ImageTransparentColor = System.Drawing.Color.White
        Me.TarPik.Name = "TarPik"
        Me.TarPik.Size = New System.Drawing.Size(22, 20)
        Me.TarPik.Text = "Pick Target Window"
        '
        'TarExt
        '
        Me.TarExt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TarExt.Image = CType(resources.GetObject("TarExt.Image"),System.Drawing.Image)
        Me.TarExt.ImageTransparentColor = System.Drawing.Color.White
        Me.TarExt.Name = "TarExt"
        Me.TarExt.Size = New System.Drawing.Size(22, 20)
        Me.TarExt.Text = "Use Extents"
        '
        'TarLim
        '
        Me.TarLim.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TarLim.Image = CType(resources.GetObject("TarLim.Image"),System.Drawing.Image)
        Me.TarLim.ImageTransparentColor = System.Drawing.Color.White
        Me.TarLim.Name = "TarLim"
        Me.TarLim.Size = New System.Drawing.Size(22, 20)
        Me.TarLim.Text = "Use Limits"
        '
        'TarObj
        '
        Me.TarObj.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TarObj.Image = CType(resources.GetObject("TarObj.Image"),System.Drawing.Image)
        Me.TarObj.ImageTransparentColor = System.Drawing.Color.White
        Me.TarObj.Name = "TarObj"
        Me.TarObj.Size = New System.Drawing.Size(22, 20)
        Me.TarObj.Text = "Use Object Extents"
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = true
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Location = New System.Drawing.Point(10, 33)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(67, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "View Height:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VueHgt
        '
        Me.VueHgt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.VueHgt.Location = New System.Drawing.Point(83, 30)
        Me.VueHgt.Name = "VueHgt"
        Me.VueHgt.ReadOnly = true
        Me.VueHgt.Size = New System.Drawing.Size(147, 20)
        Me.VueHgt.TabIndex = 99
        Me.VueHgt.TabStop = false
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = true
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(13, 59)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "View Width:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VueWid
        '
        Me.VueWid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.VueWid.Location = New System.Drawing.Point(83, 56)
        Me.VueWid.Name = "VueWid"
        Me.VueWid.ReadOnly = true
        Me.VueWid.Size = New System.Drawing.Size(147, 20)
        Me.VueWid.TabIndex = 99
        Me.VueWid.TabStop = false
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = true
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Location = New System.Drawing.Point(14, 85)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Target LLX:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = true
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Location = New System.Drawing.Point(14, 111)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(63, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Target LLY:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label7.AutoSize = true
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Location = New System.Drawing.Point(10, 137)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(67, 13)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Target URX:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label8.AutoSize = true
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Location = New System.Drawing.Point(10, 163)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(67, 13)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "Target URY:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = true
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(7, 189)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 13)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "Result Rows:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ResRow
        '
        Me.ResRow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ResRow.Location = New System.Drawing.Point(83, 186)
        Me.ResRow.Name = "ResRow"
        Me.ResRow.ReadOnly = true
        Me.ResRow.Size = New System.Drawing.Size(147, 20)
        Me.ResRow.TabIndex = 99
        Me.ResRow.TabStop = false
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = true
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(14, 215)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 32
        Me.Label2.Text = "Result Cols:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ResCol
        '
        Me.ResCol.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ResCol.Location = New System.Drawing.Point(83, 212)
        Me.ResCol.Name = "ResCol"
        Me.ResCol.ReadOnly = true
        Me.ResCol.Size = New System.Drawing.Size(147, 20)
        Me.ResCol.TabIndex = 99
        Me.ResCol.TabStop = false
        '
        'Label10
        '
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label10.AutoSize = true
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label10.Location = New System.Drawing.Point(15, 241)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(62, 13)
        Me.Label10.TabIndex = 100
        Me.Label10.Text = "Result LLX:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label11.AutoSize = true
        Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label11.Location = New System.Drawing.Point(15, 267)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(62, 13)
        Me.Label11.TabIndex = 101
        Me.Label11.Text = "Result LLY:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label12.AutoSize = true
        Me.Label12.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label12.Location = New System.Drawing.Point(11, 293)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(66, 13)
        Me.Label12.TabIndex = 102
        Me.Label12.Text = "Result URX:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label13.AutoSize = true
        Me.Label13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label13.Location = New System.Drawing.Point(11, 319)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(66, 13)
        Me.Label13.TabIndex = 103
        Me.Label13.Text = "Result URY:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ResLLX
        '
        Me.ResLLX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ResLLX.Location = New System.Drawing.Point(83, 238)
        Me.ResLLX.Name = "ResLLX"
        Me.ResLLX.ReadOnly = true
        Me.ResLLX.Size = New System.Drawing.Size(147, 20)
        Me.ResLLX.TabIndex = 99
        Me.ResLLX.TabStop = false
        '
        'ResLLY
        '
        Me.ResLLY.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ResLLY.Location = New System.Drawing.Point(83, 264)
        Me.ResLLY.Name = "ResLLY"
        Me.ResLLY.ReadOnly = true
        Me.ResLLY.Size = New System.Drawing.Size(147, 20)
        Me.ResLLY.TabIndex = 99
        Me.ResLLY.TabStop = false
        '
        'ResURX
        '
        Me.ResURX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ResURX.Location = New System.Drawing.Point(83, 290)
        Me.ResURX.Name = "ResURX"
        Me.ResURX.ReadOnly = true
        Me.ResURX.Size = New System.Drawing.Size(147, 20)
        Me.ResURX.TabIndex = 99
        Me.ResURX.TabStop = false
        '
        'ResURY
        '
        Me.ResURY.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ResURY.Location = New System.Drawing.Point(83, 316)
        Me.ResURY.Name = "ResURY"
        Me.ResURY.ReadOnly = true
        Me.ResURY.Size = New System.Drawing.Size(147, 20)
        Me.ResURY.TabIndex = 99
        Me.ResURY.TabStop = false
        '
        'FrmPau
        '
        Me.FrmPau.AutoSize = true
        Me.PrmLyo.SetColumnSpan(Me.FrmPau, 2)
        Me.FrmPau.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FrmPau.Location = New System.Drawing.Point(83, 369)
        Me.FrmPau.Name = "FrmPau"
        Me.FrmPau.Size = New System.Drawing.Size(144, 18)
        Me.FrmPau.TabIndex = 6
        Me.FrmPau.Text = "Pause Between Frames"
        Me.FrmPau.UseVisualStyleBackColor = true
        '
        'Label9
        '
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label9.AutoSize = true
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label9.Location = New System.Drawing.Point(12, 346)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 13)
        Me.Label9.TabIndex = 29
        Me.Label9.Text = "Insert Layer:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label14.AutoSize = true
        Me.Label14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label14.Location = New System.Drawing.Point(3, 7)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(74, 13)
        Me.Label14.TabIndex = 110
        Me.Label14.Text = "Image Format:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ImgFmt
        '
        Me.ImgFmt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ImgFmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ImgFmt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ImgFmt.FormattingEnabled = true
        Me.ImgFmt.Items.AddRange(New Object() {"BMP", "JPG", "PNG", "TIF"})
        Me.ImgFmt.Location = New System.Drawing.Point(83, 3)
        Me.ImgFmt.Name = "ImgFmt"
        Me.ImgFmt.Size = New System.Drawing.Size(147, 21)
        Me.ImgFmt.TabIndex = 0
        '
        'ImgCaptureIns
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(275, 467)
        Me.Controls.add(Me.BtnLyo)
        Me.Controls.add(Me.PrmFrm)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "ImgCaptureIns"
        Me.ShowIcon = false
        Me.ShowInTaskbar = false
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Capture & Insert"
        Me.BtnLyo.ResumeLayout(false)
        Me.PrmFrm.ResumeLayout(false)
        Me.PrmFrm.PerformLayout
        Me.PrmLyo.ResumeLayout(false)
        Me.PrmLyo.PerformLayout
        Me.TarBar.ResumeLayout(false)
        Me.TarBar.PerformLayout
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents UseLay As System.Windows.Forms.ComboBox
    Friend WithEvents TarLLX As System.Windows.Forms.TextBox
    Friend WithEvents TarLLY As System.Windows.Forms.TextBox
    Friend WithEvents TarURY As System.Windows.Forms.TextBox
    Friend WithEvents TarURX As System.Windows.Forms.TextBox
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents VueHgt As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents VueWid As System.Windows.Forms.TextBox
    Friend WithEvents TarBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TarPik As System.Windows.Forms.ToolStripButton
    Friend WithEvents TarExt As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TarLim As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TarObj As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ResRow As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ResCol As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ResLLX As System.Windows.Forms.TextBox
    Friend WithEvents ResLLY As System.Windows.Forms.TextBox
    Friend WithEvents ResURX As System.Windows.Forms.TextBox
    Friend WithEvents ResURY As System.Windows.Forms.TextBox
    Friend WithEvents FrmPau As System.Windows.Forms.CheckBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ImgFmt As System.Windows.Forms.ComboBox
End Class

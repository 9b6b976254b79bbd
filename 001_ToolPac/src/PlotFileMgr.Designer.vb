<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlotFileMgr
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PlotFileMgr))
        Me.PrcFrm = New System.Windows.Forms.GroupBox()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me._File = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Port = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Copies = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Pause = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TooBar = New System.Windows.Forms.ToolStrip()
        Me.AddPlt = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.NewLst = New System.Windows.Forms.ToolStripButton()
        Me.OpnLst = New System.Windows.Forms.ToolStripButton()
        Me.SavLst = New System.Windows.Forms.ToolStripButton()
        Me.Print = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Cut = New System.Windows.Forms.ToolStripButton()
        Me.Copy = New System.Windows.Forms.ToolStripButton()
        Me.Paste = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.RowAdd = New System.Windows.Forms.ToolStripButton()
        Me.RowIns = New System.Windows.Forms.ToolStripButton()
        Me.RowDel = New System.Windows.Forms.ToolStripButton()
        Me.RowUp = New System.Windows.Forms.ToolStripButton()
        Me.RowDown = New System.Windows.Forms.ToolStripButton()
        Me.SrtAsc = New System.Windows.Forms.ToolStripButton()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.TopLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.NumCpy = New System.Windows.Forms.TextBox()
        Me.PrtLst = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PauSec = New System.Windows.Forms.TextBox()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Help = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrcFrm.SuspendLayout()
        Me.TooBar.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.TopLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'PrcFrm
        '
        Me.PrcFrm.Controls.Add(Me.PrcGrd)
        Me.PrcFrm.Controls.Add(Me.TooBar)
        Me.PrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrcFrm.Location = New System.Drawing.Point(3, 84)
        Me.PrcFrm.Name = "PrcFrm"
        Me.PrcFrm.Padding = New System.Windows.Forms.Padding(9, 3, 9, 9)
        Me.PrcFrm.Size = New System.Drawing.Size(593, 322)
        Me.PrcFrm.TabIndex = 27
        Me.PrcFrm.TabStop = False
        Me.PrcFrm.Text = "Plot Spool List"
        '
        'PrcGrd
        '
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._File, Me._Port, Me._Copies, Me._Pause})
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(9, 41)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.RowTemplate.Height = 18
        Me.PrcGrd.Size = New System.Drawing.Size(575, 272)
        Me.PrcGrd.TabIndex = 15
        '
        '_File
        '
        Me._File.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me._File.HeaderText = "File"
        Me._File.Name = "_File"
        '
        '_Port
        '
        Me._Port.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Port.HeaderText = "Port"
        Me._Port.Name = "_Port"
        Me._Port.Width = 51
        '
        '_Copies
        '
        Me._Copies.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Copies.HeaderText = "Copies"
        Me._Copies.Name = "_Copies"
        Me._Copies.Width = 64
        '
        '_Pause
        '
        Me._Pause.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Pause.HeaderText = "Pause"
        Me._Pause.Name = "_Pause"
        Me._Pause.Width = 62
        '
        'TooBar
        '
        Me.TooBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddPlt, Me.ToolStripSeparator1, Me.NewLst, Me.OpnLst, Me.SavLst, Me.Print, Me.ToolStripSeparator4, Me.Cut, Me.Copy, Me.Paste, Me.ToolStripSeparator2, Me.RowAdd, Me.RowIns, Me.RowDel, Me.RowUp, Me.RowDown, Me.SrtAsc})
        Me.TooBar.Location = New System.Drawing.Point(9, 16)
        Me.TooBar.Name = "TooBar"
        Me.TooBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TooBar.Size = New System.Drawing.Size(575, 25)
        Me.TooBar.TabIndex = 16
        Me.TooBar.Text = "ToolStrip1"
        '
        'AddPlt
        '
        Me.AddPlt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddPlt.Image = CType(resources.GetObject("AddPlt.Image"), System.Drawing.Image)
        Me.AddPlt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AddPlt.ImageTransparentColor = System.Drawing.Color.White
        Me.AddPlt.Name = "AddPlt"
        Me.AddPlt.Size = New System.Drawing.Size(23, 22)
        Me.AddPlt.Text = "Import"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'NewLst
        '
        Me.NewLst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NewLst.Image = CType(resources.GetObject("NewLst.Image"), System.Drawing.Image)
        Me.NewLst.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.NewLst.ImageTransparentColor = System.Drawing.Color.White
        Me.NewLst.Name = "NewLst"
        Me.NewLst.Size = New System.Drawing.Size(23, 22)
        Me.NewLst.Text = "New List"
        '
        'OpnLst
        '
        Me.OpnLst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpnLst.Image = CType(resources.GetObject("OpnLst.Image"), System.Drawing.Image)
        Me.OpnLst.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.OpnLst.ImageTransparentColor = System.Drawing.Color.White
        Me.OpnLst.Name = "OpnLst"
        Me.OpnLst.Size = New System.Drawing.Size(23, 22)
        Me.OpnLst.Text = "Open List"
        '
        'SavLst
        '
        Me.SavLst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SavLst.Image = CType(resources.GetObject("SavLst.Image"), System.Drawing.Image)
        Me.SavLst.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SavLst.ImageTransparentColor = System.Drawing.Color.White
        Me.SavLst.Name = "SavLst"
        Me.SavLst.Size = New System.Drawing.Size(23, 22)
        Me.SavLst.Text = "Save List"
        '
        'Print
        '
        Me.Print.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Print.Image = CType(resources.GetObject("Print.Image"), System.Drawing.Image)
        Me.Print.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Print.ImageTransparentColor = System.Drawing.Color.White
        Me.Print.Name = "Print"
        Me.Print.Size = New System.Drawing.Size(23, 22)
        Me.Print.Text = "Print"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'Cut
        '
        Me.Cut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Cut.Image = CType(resources.GetObject("Cut.Image"), System.Drawing.Image)
        Me.Cut.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Cut.ImageTransparentColor = System.Drawing.Color.White
        Me.Cut.Name = "Cut"
        Me.Cut.Size = New System.Drawing.Size(23, 22)
        Me.Cut.Text = "Cut"
        '
        'Copy
        '
        Me.Copy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Copy.Image = CType(resources.GetObject("Copy.Image"), System.Drawing.Image)
        Me.Copy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Copy.ImageTransparentColor = System.Drawing.Color.White
        Me.Copy.Name = "Copy"
        Me.Copy.Size = New System.Drawing.Size(23, 22)
        Me.Copy.Text = "Copy"
        '
        'Paste
        '
        Me.Paste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Paste.Image = CType(resources.GetObject("Paste.Image"), System.Drawing.Image)
        Me.Paste.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.Paste.ImageTransparentColor = System.Drawing.Color.White
        Me.Paste.Name = "Paste"
        Me.Paste.Size = New System.Drawing.Size(23, 22)
        Me.Paste.Text = "Paste"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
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
        'RowUp
        '
        Me.RowUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowUp.Image = CType(resources.GetObject("RowUp.Image"), System.Drawing.Image)
        Me.RowUp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RowUp.ImageTransparentColor = System.Drawing.Color.White
        Me.RowUp.Name = "RowUp"
        Me.RowUp.Size = New System.Drawing.Size(23, 22)
        Me.RowUp.Text = "Move Row Up"
        '
        'RowDown
        '
        Me.RowDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowDown.Image = CType(resources.GetObject("RowDown.Image"), System.Drawing.Image)
        Me.RowDown.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RowDown.ImageTransparentColor = System.Drawing.Color.White
        Me.RowDown.Name = "RowDown"
        Me.RowDown.Size = New System.Drawing.Size(23, 22)
        Me.RowDown.Text = "Move Row Down"
        '
        'SrtAsc
        '
        Me.SrtAsc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SrtAsc.Image = CType(resources.GetObject("SrtAsc.Image"), System.Drawing.Image)
        Me.SrtAsc.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SrtAsc.ImageTransparentColor = System.Drawing.Color.White
        Me.SrtAsc.Name = "SrtAsc"
        Me.SrtAsc.Size = New System.Drawing.Size(23, 22)
        Me.SrtAsc.Text = "Sort Rows"
        '
        'Frame1
        '
        Me.Frame1.AutoSize = True
        Me.Frame1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Frame1.Controls.Add(Me.TopLyo)
        Me.Frame1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Frame1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame1.Location = New System.Drawing.Point(3, 3)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.Frame1.Size = New System.Drawing.Size(593, 75)
        Me.Frame1.TabIndex = 28
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "New Record Values"
        '
        'TopLyo
        '
        Me.TopLyo.AutoSize = True
        Me.TopLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TopLyo.ColumnCount = 4
        Me.TopLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TopLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TopLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TopLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 380.0!))
        Me.TopLyo.Controls.Add(Me.NumCpy, 1, 1)
        Me.TopLyo.Controls.Add(Me.PrtLst, 1, 0)
        Me.TopLyo.Controls.Add(Me.Label1, 0, 0)
        Me.TopLyo.Controls.Add(Me.Label2, 0, 1)
        Me.TopLyo.Controls.Add(Me.Label3, 2, 1)
        Me.TopLyo.Controls.Add(Me.PauSec, 3, 1)
        Me.TopLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TopLyo.Location = New System.Drawing.Point(6, 16)
        Me.TopLyo.Name = "TopLyo"
        Me.TopLyo.RowCount = 2
        Me.TopLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TopLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TopLyo.Size = New System.Drawing.Size(581, 53)
        Me.TopLyo.TabIndex = 33
        '
        'NumCpy
        '
        Me.NumCpy.AcceptsReturn = True
        Me.NumCpy.BackColor = System.Drawing.SystemColors.Window
        Me.NumCpy.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumCpy.Location = New System.Drawing.Point(69, 30)
        Me.NumCpy.MaxLength = 0
        Me.NumCpy.Name = "NumCpy"
        Me.NumCpy.Size = New System.Drawing.Size(52, 20)
        Me.NumCpy.TabIndex = 21
        Me.NumCpy.Text = "1"
        Me.NumCpy.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PrtLst
        '
        Me.PrtLst.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrtLst.BackColor = System.Drawing.SystemColors.Window
        Me.TopLyo.SetColumnSpan(Me.PrtLst, 3)
        Me.PrtLst.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrtLst.Location = New System.Drawing.Point(69, 3)
        Me.PrtLst.Name = "PrtLst"
        Me.PrtLst.Size = New System.Drawing.Size(509, 21)
        Me.PrtLst.Sorted = True
        Me.PrtLst.TabIndex = 19
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(3, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Port Name:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(21, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 13)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Copies:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(158, 33)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 13)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Pause:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PauSec
        '
        Me.PauSec.AcceptsReturn = True
        Me.PauSec.BackColor = System.Drawing.SystemColors.Window
        Me.PauSec.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PauSec.Location = New System.Drawing.Point(204, 30)
        Me.PauSec.MaxLength = 0
        Me.PauSec.Name = "PauSec"
        Me.PauSec.Size = New System.Drawing.Size(52, 20)
        Me.PauSec.TabIndex = 23
        Me.PauSec.Text = "0"
        Me.PauSec.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(74, 25)
        Me.Accept.TabIndex = 29
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(83, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(74, 25)
        Me.Cancel.TabIndex = 30
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Help
        '
        Me.Help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Help.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Help.Location = New System.Drawing.Point(163, 3)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(74, 25)
        Me.Help.TabIndex = 31
        Me.Help.Text = "Help"
        Me.Help.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.PrcFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.Frame1, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(599, 447)
        Me.FrmLyo.TabIndex = 32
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
        Me.BtnLyo.Controls.Add(Me.Help, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(179, 412)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(240, 31)
        Me.BtnLyo.TabIndex = 33
        '
        'PlotFileMgr
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(599, 447)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 350)
        Me.Name = "PlotFileMgr"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Plot File Manager"
        Me.PrcFrm.ResumeLayout(False)
        Me.PrcFrm.PerformLayout()
        Me.TooBar.ResumeLayout(False)
        Me.TooBar.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.TopLyo.ResumeLayout(False)
        Me.TopLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents PrcFrm As System.Windows.Forms.GroupBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents PrtLst As System.Windows.Forms.ComboBox
    Public WithEvents NumCpy As System.Windows.Forms.TextBox
    Public WithEvents PauSec As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents Help As System.Windows.Forms.Button
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TooBar As System.Windows.Forms.ToolStrip
    Friend WithEvents AddPlt As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Cut As System.Windows.Forms.ToolStripButton
    Friend WithEvents Copy As System.Windows.Forms.ToolStripButton
    Friend WithEvents Paste As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RowAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowIns As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowDown As System.Windows.Forms.ToolStripButton
    Friend WithEvents SrtAsc As System.Windows.Forms.ToolStripButton
    Friend WithEvents Print As System.Windows.Forms.ToolStripButton
    Friend WithEvents _File As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Port As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Copies As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Pause As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NewLst As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OpnLst As System.Windows.Forms.ToolStripButton
    Friend WithEvents SavLst As System.Windows.Forms.ToolStripButton
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TopLyo As System.Windows.Forms.TableLayoutPanel
End Class

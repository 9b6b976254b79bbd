<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LtypeManager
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LtypeManager))
        Me.LinLft = New System.Windows.Forms.Label()
        Me.LinRgt = New System.Windows.Forms.Label()
        Me.PreLbl = New System.Windows.Forms.Label()
        Me.PrvLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrvFrm = New System.Windows.Forms.GroupBox()
        Me.LtpFrm = New System.Windows.Forms.GroupBox()
        Me.LftLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.UseSym = New System.Windows.Forms.RadioButton()
        Me.SymLst = New System.Windows.Forms.CheckedListBox()
        Me.UseTxt = New System.Windows.Forms.RadioButton()
        Me.SymBar = New System.Windows.Forms.ToolStrip()
        Me.SymAll = New System.Windows.Forms.ToolStripButton()
        Me.SymNon = New System.Windows.Forms.ToolStripButton()
        Me.TxtStl = New System.Windows.Forms.Label()
        Me.TxtTxl = New System.Windows.Forms.Label()
        Me.TxtStr = New System.Windows.Forms.TextBox()
        Me.TxtSty = New System.Windows.Forms.ComboBox()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FntNam = New System.Windows.Forms.Label()
        Me.PrvLyo.SuspendLayout()
        Me.PrvFrm.SuspendLayout()
        Me.LtpFrm.SuspendLayout()
        Me.LftLyo.SuspendLayout()
        Me.SymBar.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'LinLft
        '
        Me.LinLft.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinLft.BackColor = System.Drawing.Color.Black
        Me.LinLft.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LinLft.Location = New System.Drawing.Point(3, 16)
        Me.LinLft.Name = "LinLft"
        Me.LinLft.Size = New System.Drawing.Size(94, 2)
        Me.LinLft.TabIndex = 14
        '
        'LinRgt
        '
        Me.LinRgt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinRgt.BackColor = System.Drawing.Color.Black
        Me.LinRgt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LinRgt.Location = New System.Drawing.Point(125, 16)
        Me.LinRgt.Name = "LinRgt"
        Me.LinRgt.Size = New System.Drawing.Size(94, 2)
        Me.LinRgt.TabIndex = 15
        '
        'PreLbl
        '
        Me.PreLbl.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PreLbl.AutoSize = True
        Me.PreLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PreLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PreLbl.Location = New System.Drawing.Point(103, 8)
        Me.PreLbl.Name = "PreLbl"
        Me.PreLbl.Size = New System.Drawing.Size(16, 18)
        Me.PreLbl.TabIndex = 16
        Me.PreLbl.Text = "?"
        Me.PreLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PrvLyo
        '
        Me.PrvLyo.ColumnCount = 3
        Me.PrvLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrvLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrvLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrvLyo.Controls.Add(Me.PreLbl, 1, 0)
        Me.PrvLyo.Controls.Add(Me.LinRgt, 2, 0)
        Me.PrvLyo.Controls.Add(Me.LinLft, 0, 0)
        Me.PrvLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrvLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrvLyo.Name = "PrvLyo"
        Me.PrvLyo.RowCount = 1
        Me.PrvLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrvLyo.Size = New System.Drawing.Size(222, 35)
        Me.PrvLyo.TabIndex = 17
        '
        'PrvFrm
        '
        Me.PrvFrm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrvFrm.Controls.Add(Me.PrvLyo)
        Me.PrvFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrvFrm.Location = New System.Drawing.Point(3, 394)
        Me.PrvFrm.Name = "PrvFrm"
        Me.PrvFrm.Size = New System.Drawing.Size(228, 54)
        Me.PrvFrm.TabIndex = 18
        Me.PrvFrm.TabStop = False
        Me.PrvFrm.Text = "Preview"
        '
        'LtpFrm
        '
        Me.LtpFrm.Controls.Add(Me.LftLyo)
        Me.LtpFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LtpFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LtpFrm.Location = New System.Drawing.Point(3, 3)
        Me.LtpFrm.Name = "LtpFrm"
        Me.LtpFrm.Padding = New System.Windows.Forms.Padding(6, 6, 6, 3)
        Me.FrmLyo.SetRowSpan(Me.LtpFrm, 2)
        Me.LtpFrm.Size = New System.Drawing.Size(228, 385)
        Me.LtpFrm.TabIndex = 20
        Me.LtpFrm.TabStop = False
        Me.LtpFrm.Text = "Linetypes"
        '
        'LftLyo
        '
        Me.LftLyo.ColumnCount = 3
        Me.LftLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.LftLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.LftLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LftLyo.Controls.Add(Me.UseSym, 0, 0)
        Me.LftLyo.Controls.Add(Me.SymLst, 1, 2)
        Me.LftLyo.Controls.Add(Me.UseTxt, 0, 4)
        Me.LftLyo.Controls.Add(Me.SymBar, 1, 1)
        Me.LftLyo.Controls.Add(Me.TxtStl, 1, 5)
        Me.LftLyo.Controls.Add(Me.TxtTxl, 1, 6)
        Me.LftLyo.Controls.Add(Me.TxtStr, 2, 6)
        Me.LftLyo.Controls.Add(Me.TxtSty, 2, 5)
        Me.LftLyo.Controls.Add(Me.FntNam, 1, 3)
        Me.LftLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LftLyo.Location = New System.Drawing.Point(6, 19)
        Me.LftLyo.Name = "LftLyo"
        Me.LftLyo.RowCount = 7
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.LftLyo.Size = New System.Drawing.Size(216, 363)
        Me.LftLyo.TabIndex = 33
        '
        'UseSym
        '
        Me.UseSym.AutoSize = True
        Me.UseSym.Checked = True
        Me.LftLyo.SetColumnSpan(Me.UseSym, 3)
        Me.UseSym.Location = New System.Drawing.Point(3, 3)
        Me.UseSym.Name = "UseSym"
        Me.UseSym.Size = New System.Drawing.Size(59, 17)
        Me.UseSym.TabIndex = 0
        Me.UseSym.TabStop = True
        Me.UseSym.Text = "Symbol"
        Me.UseSym.UseVisualStyleBackColor = True
        '
        'SymLst
        '
        Me.LftLyo.SetColumnSpan(Me.SymLst, 2)
        Me.SymLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SymLst.FormattingEnabled = True
        Me.SymLst.Location = New System.Drawing.Point(23, 52)
        Me.SymLst.Name = "SymLst"
        Me.SymLst.Size = New System.Drawing.Size(190, 215)
        Me.SymLst.TabIndex = 21
        '
        'UseTxt
        '
        Me.UseTxt.AutoSize = True
        Me.LftLyo.SetColumnSpan(Me.UseTxt, 3)
        Me.UseTxt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UseTxt.Location = New System.Drawing.Point(3, 286)
        Me.UseTxt.Name = "UseTxt"
        Me.UseTxt.Size = New System.Drawing.Size(52, 18)
        Me.UseTxt.TabIndex = 1
        Me.UseTxt.Text = "Text"
        Me.UseTxt.UseVisualStyleBackColor = True
        '
        'SymBar
        '
        Me.LftLyo.SetColumnSpan(Me.SymBar, 2)
        Me.SymBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SymBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.SymBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SymAll, Me.SymNon})
        Me.SymBar.Location = New System.Drawing.Point(20, 23)
        Me.SymBar.Name = "SymBar"
        Me.SymBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.SymBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.SymBar.Size = New System.Drawing.Size(196, 26)
        Me.SymBar.TabIndex = 32
        '
        'SymAll
        '
        Me.SymAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SymAll.Image = CType(resources.GetObject("SymAll.Image"), System.Drawing.Image)
        Me.SymAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SymAll.ImageTransparentColor = System.Drawing.Color.White
        Me.SymAll.Name = "SymAll"
        Me.SymAll.Size = New System.Drawing.Size(23, 20)
        Me.SymAll.Text = "Select All"
        '
        'SymNon
        '
        Me.SymNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SymNon.Image = CType(resources.GetObject("SymNon.Image"), System.Drawing.Image)
        Me.SymNon.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SymNon.ImageTransparentColor = System.Drawing.Color.White
        Me.SymNon.Name = "SymNon"
        Me.SymNon.Size = New System.Drawing.Size(23, 20)
        Me.SymNon.Text = "Clear All"
        '
        'TxtStl
        '
        Me.TxtStl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TxtStl.AutoSize = True
        Me.TxtStl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TxtStl.Location = New System.Drawing.Point(23, 314)
        Me.TxtStl.Name = "TxtStl"
        Me.TxtStl.Size = New System.Drawing.Size(33, 13)
        Me.TxtStl.TabIndex = 34
        Me.TxtStl.Text = "Style:"
        Me.TxtStl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TxtTxl
        '
        Me.TxtTxl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TxtTxl.AutoSize = True
        Me.TxtTxl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TxtTxl.Location = New System.Drawing.Point(25, 342)
        Me.TxtTxl.Name = "TxtTxl"
        Me.TxtTxl.Size = New System.Drawing.Size(31, 13)
        Me.TxtTxl.TabIndex = 35
        Me.TxtTxl.Text = "Text:"
        Me.TxtTxl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TxtStr
        '
        Me.TxtStr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtStr.Location = New System.Drawing.Point(62, 338)
        Me.TxtStr.Name = "TxtStr"
        Me.TxtStr.Size = New System.Drawing.Size(151, 20)
        Me.TxtStr.TabIndex = 33
        '
        'TxtSty
        '
        Me.TxtSty.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtSty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TxtSty.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TxtSty.FormattingEnabled = True
        Me.TxtSty.Location = New System.Drawing.Point(62, 310)
        Me.TxtSty.Name = "TxtSty"
        Me.TxtSty.Size = New System.Drawing.Size(151, 21)
        Me.TxtSty.TabIndex = 36
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 3)
        Me.FrmLyo.Controls.Add(Me.LtpFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.PrvFrm, 0, 2)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(234, 489)
        Me.FrmLyo.TabIndex = 21
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(3, 454)
        Me.BtnLyo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(228, 35)
        Me.BtnLyo.TabIndex = 59
        '
        'Accept
        '
        Me.Accept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(70, 29)
        Me.Accept.TabIndex = 3
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(79, 3)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(70, 29)
        Me.Cancel.TabIndex = 4
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(155, 3)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(70, 29)
        Me.ShoHlp.TabIndex = 5
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'FntNam
        '
        Me.FntNam.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.FntNam.AutoSize = True
        Me.LftLyo.SetColumnSpan(Me.FntNam, 2)
        Me.FntNam.Location = New System.Drawing.Point(23, 270)
        Me.FntNam.Name = "FntNam"
        Me.FntNam.Size = New System.Drawing.Size(16, 13)
        Me.FntNam.TabIndex = 99
        Me.FntNam.Text = "..."
        '
        'LtypeManager
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(240, 495)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(210, 395)
        Me.Name = "LtypeManager"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Linetype Manager"
        Me.PrvLyo.ResumeLayout(False)
        Me.PrvLyo.PerformLayout()
        Me.PrvFrm.ResumeLayout(False)
        Me.LtpFrm.ResumeLayout(False)
        Me.LftLyo.ResumeLayout(False)
        Me.LftLyo.PerformLayout()
        Me.SymBar.ResumeLayout(False)
        Me.SymBar.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LinLft As System.Windows.Forms.Label
    Friend WithEvents LinRgt As System.Windows.Forms.Label
    Friend WithEvents PreLbl As System.Windows.Forms.Label
    Friend WithEvents PrvLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrvFrm As System.Windows.Forms.GroupBox
    Friend WithEvents LtpFrm As System.Windows.Forms.GroupBox
    Friend WithEvents SymLst As System.Windows.Forms.CheckedListBox
    Friend WithEvents SymBar As System.Windows.Forms.ToolStrip
    Friend WithEvents SymAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents SymNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents LftLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents UseSym As System.Windows.Forms.RadioButton
    Friend WithEvents UseTxt As System.Windows.Forms.RadioButton
    Friend WithEvents TxtStr As System.Windows.Forms.TextBox
    Friend WithEvents TxtStl As System.Windows.Forms.Label
    Friend WithEvents TxtTxl As System.Windows.Forms.Label
    Friend WithEvents TxtSty As System.Windows.Forms.ComboBox
    Friend WithEvents FntNam As System.Windows.Forms.Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LyoSaveFile
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LyoSaveFile))
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LyoFrm = New System.Windows.Forms.GroupBox()
        Me.LyoLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LyoLst = New System.Windows.Forms.ListBox()
        Me.LyoBar = New System.Windows.Forms.ToolStrip()
        Me.LyoAll = New System.Windows.Forms.ToolStripButton()
        Me.LyoNon = New System.Windows.Forms.ToolStripButton()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FolNam = New System.Windows.Forms.TextBox()
        Me.FolSel = New System.Windows.Forms.Button()
        Me.FolLbl = New System.Windows.Forms.Label()
        Me.DwgFmt = New System.Windows.Forms.ComboBox()
        Me.FrmLyo.SuspendLayout()
        Me.LyoFrm.SuspendLayout()
        Me.LyoLyo.SuspendLayout()
        Me.LyoBar.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.Controls.Add(Me.LyoFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(251, 371)
        Me.FrmLyo.TabIndex = 13
        '
        'LyoFrm
        '
        Me.LyoFrm.Controls.Add(Me.LyoLyo)
        Me.LyoFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LyoFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LyoFrm.Location = New System.Drawing.Point(3, 3)
        Me.LyoFrm.Name = "LyoFrm"
        Me.LyoFrm.Size = New System.Drawing.Size(245, 249)
        Me.LyoFrm.TabIndex = 63
        Me.LyoFrm.TabStop = False
        Me.LyoFrm.Text = "Source Layouts"
        '
        'LyoLyo
        '
        Me.LyoLyo.ColumnCount = 2
        Me.LyoLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LyoLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.LyoLyo.Controls.Add(Me.LyoLst, 0, 0)
        Me.LyoLyo.Controls.Add(Me.LyoBar, 1, 0)
        Me.LyoLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LyoLyo.Location = New System.Drawing.Point(3, 16)
        Me.LyoLyo.Name = "LyoLyo"
        Me.LyoLyo.RowCount = 1
        Me.LyoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LyoLyo.Size = New System.Drawing.Size(239, 230)
        Me.LyoLyo.TabIndex = 100
        '
        'LyoLst
        '
        Me.LyoLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LyoLst.FormattingEnabled = True
        Me.LyoLst.Location = New System.Drawing.Point(6, 6)
        Me.LyoLst.Margin = New System.Windows.Forms.Padding(6)
        Me.LyoLst.Name = "LyoLst"
        Me.LyoLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.LyoLst.Size = New System.Drawing.Size(203, 218)
        Me.LyoLst.Sorted = True
        Me.LyoLst.TabIndex = 15
        '
        'LyoBar
        '
        Me.LyoBar.Dock = System.Windows.Forms.DockStyle.None
        Me.LyoBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.LyoBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LyoAll, Me.LyoNon})
        Me.LyoBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.LyoBar.Location = New System.Drawing.Point(215, 0)
        Me.LyoBar.Name = "LyoBar"
        Me.LyoBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.LyoBar.Size = New System.Drawing.Size(24, 48)
        Me.LyoBar.TabIndex = 99
        '
        'LyoAll
        '
        Me.LyoAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LyoAll.Image = CType(resources.GetObject("LyoAll.Image"), System.Drawing.Image)
        Me.LyoAll.ImageTransparentColor = System.Drawing.Color.White
        Me.LyoAll.Name = "LyoAll"
        Me.LyoAll.Size = New System.Drawing.Size(22, 20)
        Me.LyoAll.Text = "Select All"
        '
        'LyoNon
        '
        Me.LyoNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LyoNon.Image = CType(resources.GetObject("LyoNon.Image"), System.Drawing.Image)
        Me.LyoNon.ImageTransparentColor = System.Drawing.Color.White
        Me.LyoNon.Name = "LyoNon"
        Me.LyoNon.Size = New System.Drawing.Size(22, 20)
        Me.LyoNon.Text = "Clear All"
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
        Me.BtnLyo.Location = New System.Drawing.Point(8, 339)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(234, 29)
        Me.BtnLyo.TabIndex = 60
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
        Me.Accept.Size = New System.Drawing.Size(72, 26)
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
        Me.Cancel.Location = New System.Drawing.Point(81, 3)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(72, 26)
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
        Me.ShoHlp.Location = New System.Drawing.Point(159, 3)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(72, 26)
        Me.ShoHlp.TabIndex = 5
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = True
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrmFrm.Location = New System.Drawing.Point(3, 258)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Size = New System.Drawing.Size(245, 75)
        Me.PrmFrm.TabIndex = 62
        Me.PrmFrm.TabStop = False
        Me.PrmFrm.Text = "Output Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.ColumnCount = 3
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.Controls.Add(Me.Label1, 0, 1)
        Me.PrmLyo.Controls.Add(Me.FolNam, 1, 0)
        Me.PrmLyo.Controls.Add(Me.FolSel, 2, 0)
        Me.PrmLyo.Controls.Add(Me.FolLbl, 0, 0)
        Me.PrmLyo.Controls.Add(Me.DwgFmt, 1, 1)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 2
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.Size = New System.Drawing.Size(239, 56)
        Me.PrmLyo.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Format:"
        '
        'FolNam
        '
        Me.FolNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolNam.Location = New System.Drawing.Point(51, 4)
        Me.FolNam.Name = "FolNam"
        Me.FolNam.ReadOnly = True
        Me.FolNam.Size = New System.Drawing.Size(158, 20)
        Me.FolNam.TabIndex = 0
        '
        'FolSel
        '
        Me.FolSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FolSel.Location = New System.Drawing.Point(215, 3)
        Me.FolSel.Name = "FolSel"
        Me.FolSel.Size = New System.Drawing.Size(21, 23)
        Me.FolSel.TabIndex = 0
        Me.FolSel.Text = "..."
        Me.FolSel.UseVisualStyleBackColor = True
        '
        'FolLbl
        '
        Me.FolLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.FolLbl.AutoSize = True
        Me.FolLbl.Location = New System.Drawing.Point(6, 8)
        Me.FolLbl.Name = "FolLbl"
        Me.FolLbl.Size = New System.Drawing.Size(39, 13)
        Me.FolLbl.TabIndex = 1
        Me.FolLbl.Text = "Folder:"
        '
        'DwgFmt
        '
        Me.DwgFmt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DwgFmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DwgFmt.FormattingEnabled = True
        Me.DwgFmt.Location = New System.Drawing.Point(51, 32)
        Me.DwgFmt.Name = "DwgFmt"
        Me.DwgFmt.Size = New System.Drawing.Size(158, 21)
        Me.DwgFmt.TabIndex = 2
        '
        'LyoSaveFile
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(257, 377)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(225, 225)
        Me.Name = "LyoSaveFile"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Layout Save to DWG"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.LyoFrm.ResumeLayout(False)
        Me.LyoLyo.ResumeLayout(False)
        Me.LyoLyo.PerformLayout()
        Me.LyoBar.ResumeLayout(False)
        Me.LyoBar.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents BtnLyo As TableLayoutPanel
    Public WithEvents Accept As Button
    Public WithEvents Cancel As Button
    Public WithEvents ShoHlp As Button
    Friend WithEvents LyoBar As ToolStrip

    Friend WithEvents LyoFrm As GroupBox
    Friend WithEvents PrmFrm As GroupBox
    Friend WithEvents PrmLyo As TableLayoutPanel
    Friend WithEvents FolNam As TextBox
    Friend WithEvents FolSel As Button

    Friend WithEvents LyoAll As ToolStripButton
    Friend WithEvents LyoNon As ToolStripButton
    Friend WithEvents LyoLst As ListBox

    Friend WithEvents Label1 As Label
    Friend WithEvents FolLbl As Label
    Friend WithEvents DwgFmt As ComboBox
    Friend WithEvents LyoLyo As TableLayoutPanel
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GenSelectCls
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GenSelectCls))
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LstBar = New System.Windows.Forms.ToolStrip()
        Me.SelAll = New System.Windows.Forms.ToolStripButton()
        Me.SelNon = New System.Windows.Forms.ToolStripButton()
        Me.DesLbl = New System.Windows.Forms.Label()
        Me.DesTxt = New System.Windows.Forms.TextBox()
        Me.LstBox = New System.Windows.Forms.ListBox()
        Me.BtnLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.LstBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnLyo.ColumnCount = 2
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(53, 328)
        Me.BtnLyo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(116, 32)
        Me.BtnLyo.TabIndex = 0
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(52, 26)
        Me.Accept.TabIndex = 1
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Location = New System.Drawing.Point(61, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(52, 26)
        Me.Cancel.TabIndex = 2
        Me.Cancel.Text = "Cancel"
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.LstBar, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 4)
        Me.FrmLyo.Controls.Add(Me.DesLbl, 0, 2)
        Me.FrmLyo.Controls.Add(Me.DesTxt, 0, 3)
        Me.FrmLyo.Controls.Add(Me.LstBox, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 5
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(222, 360)
        Me.FrmLyo.TabIndex = 2
        '
        'LstBar
        '
        Me.LstBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LstBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.LstBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelAll, Me.SelNon})
        Me.LstBar.Location = New System.Drawing.Point(0, 0)
        Me.LstBar.Name = "LstBar"
        Me.LstBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.LstBar.Size = New System.Drawing.Size(222, 25)
        Me.LstBar.TabIndex = 99
        Me.LstBar.Text = "ToolStrip2"
        '
        'SelAll
        '
        Me.SelAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelAll.Image = CType(resources.GetObject("SelAll.Image"), System.Drawing.Image)
        Me.SelAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SelAll.ImageTransparentColor = System.Drawing.Color.White
        Me.SelAll.Name = "SelAll"
        Me.SelAll.Size = New System.Drawing.Size(23, 22)
        Me.SelAll.Text = "Select All"
        '
        'SelNon
        '
        Me.SelNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelNon.Image = CType(resources.GetObject("SelNon.Image"), System.Drawing.Image)
        Me.SelNon.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SelNon.ImageTransparentColor = System.Drawing.Color.White
        Me.SelNon.Name = "SelNon"
        Me.SelNon.Size = New System.Drawing.Size(23, 22)
        Me.SelNon.Text = "Clear All"
        '
        'DesLbl
        '
        Me.DesLbl.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DesLbl.AutoSize = True
        Me.DesLbl.Location = New System.Drawing.Point(3, 258)
        Me.DesLbl.Name = "DesLbl"
        Me.DesLbl.Size = New System.Drawing.Size(63, 13)
        Me.DesLbl.TabIndex = 99
        Me.DesLbl.Text = "Description:"
        Me.DesLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DesTxt
        '
        Me.DesTxt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DesTxt.Location = New System.Drawing.Point(3, 274)
        Me.DesTxt.Multiline = True
        Me.DesTxt.Name = "DesTxt"
        Me.DesTxt.ReadOnly = True
        Me.DesTxt.Size = New System.Drawing.Size(216, 48)
        Me.DesTxt.TabIndex = 99
        Me.DesTxt.TabStop = False
        '
        'LstBox
        '
        Me.LstBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LstBox.FormattingEnabled = True
        Me.LstBox.Location = New System.Drawing.Point(3, 28)
        Me.LstBox.Name = "LstBox"
        Me.LstBox.Size = New System.Drawing.Size(216, 227)
        Me.LstBox.TabIndex = 0
        '
        'GenSelectCls
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(228, 366)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(140, 240)
        Me.Name = "GenSelectCls"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Item"
        Me.BtnLyo.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.LstBar.ResumeLayout(False)
        Me.LstBar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DesLbl As System.Windows.Forms.Label
    Friend WithEvents DesTxt As System.Windows.Forms.TextBox
    Friend WithEvents LstBar As System.Windows.Forms.ToolStrip
    Friend WithEvents SelAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents SelNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents LstBox As System.Windows.Forms.ListBox
End Class

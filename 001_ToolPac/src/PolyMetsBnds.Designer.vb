<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolyMetsBnds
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PolyMetsBnds))
        Me.ToolbarTable = New System.Windows.Forms.ToolStripButton()
        Me.SelPol = New System.Windows.Forms.Button()
        Me.ToolbarWord = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolbarExcel = New System.Windows.Forms.ToolStripButton()
        Me.MainLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.HelpShow = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.ResFrm = New System.Windows.Forms.GroupBox()
        Me.ResGrd = New System.Windows.Forms.DataGridView()
        Me.Toolbar = New System.Windows.Forms.ToolStrip()
        Me.ToolbarCopy = New System.Windows.Forms.ToolStripButton()
        Me.ToolbarSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolbarPrint = New System.Windows.Forms.ToolStripButton()
        Me.MainLayout.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.ResFrm.SuspendLayout()
        Me.Toolbar.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolbarTable
        '
        Me.ToolbarTable.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolbarTable.Image = CType(resources.GetObject("ToolbarTable.Image"), System.Drawing.Image)
        Me.ToolbarTable.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolbarTable.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolbarTable.Name = "ToolbarTable"
        Me.ToolbarTable.Size = New System.Drawing.Size(23, 20)
        Me.ToolbarTable.Text = "Send to AutoCAD"
        '
        'SelPol
        '
        Me.SelPol.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SelPol.Location = New System.Drawing.Point(10, 20)
        Me.SelPol.Name = "SelPol"
        Me.SelPol.Size = New System.Drawing.Size(121, 28)
        Me.SelPol.TabIndex = 0
        Me.SelPol.Text = "< Select Polyline"
        Me.SelPol.UseVisualStyleBackColor = True
        '
        'ToolbarWord
        '
        Me.ToolbarWord.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolbarWord.Image = CType(resources.GetObject("ToolbarWord.Image"), System.Drawing.Image)
        Me.ToolbarWord.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolbarWord.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolbarWord.Name = "ToolbarWord"
        Me.ToolbarWord.Size = New System.Drawing.Size(23, 20)
        Me.ToolbarWord.Text = "Send to Word"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 23)
        '
        'ToolbarExcel
        '
        Me.ToolbarExcel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolbarExcel.Image = CType(resources.GetObject("ToolbarExcel.Image"), System.Drawing.Image)
        Me.ToolbarExcel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolbarExcel.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolbarExcel.Name = "ToolbarExcel"
        Me.ToolbarExcel.Size = New System.Drawing.Size(23, 20)
        Me.ToolbarExcel.Text = "Send to Excel"
        '
        'MainLayout
        '
        Me.MainLayout.ColumnCount = 1
        Me.MainLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayout.Controls.Add(Me.TableLayoutPanel2, 0, 2)
        Me.MainLayout.Controls.Add(Me.Frame1, 0, 0)
        Me.MainLayout.Controls.Add(Me.ResFrm, 0, 1)
        Me.MainLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainLayout.Location = New System.Drawing.Point(0, 0)
        Me.MainLayout.Name = "MainLayout"
        Me.MainLayout.RowCount = 3
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.MainLayout.Size = New System.Drawing.Size(204, 408)
        Me.MainLayout.TabIndex = 9
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Cancel, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.HelpShow, 1, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 373)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(198, 32)
        Me.TableLayoutPanel2.TabIndex = 9
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(3, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(93, 26)
        Me.Cancel.TabIndex = 5
        Me.Cancel.Text = "Exit"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'HelpShow
        '
        Me.HelpShow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.HelpShow.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpShow.Location = New System.Drawing.Point(102, 3)
        Me.HelpShow.Name = "HelpShow"
        Me.HelpShow.Size = New System.Drawing.Size(93, 26)
        Me.HelpShow.TabIndex = 6
        Me.HelpShow.Text = "Help ..."
        Me.HelpShow.UseVisualStyleBackColor = True
        '
        'Frame1
        '
        Me.Frame1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Frame1.Controls.Add(Me.SelPol)
        Me.Frame1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame1.Location = New System.Drawing.Point(3, 3)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(198, 54)
        Me.Frame1.TabIndex = 4
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Specifications"
        '
        'ResFrm
        '
        Me.ResFrm.Controls.Add(Me.ResGrd)
        Me.ResFrm.Controls.Add(Me.Toolbar)
        Me.ResFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ResFrm.Location = New System.Drawing.Point(3, 63)
        Me.ResFrm.Name = "ResFrm"
        Me.ResFrm.Padding = New System.Windows.Forms.Padding(9, 3, 9, 9)
        Me.ResFrm.Size = New System.Drawing.Size(198, 302)
        Me.ResFrm.TabIndex = 7
        Me.ResFrm.TabStop = False
        Me.ResFrm.Text = "Results"
        '
        'ResGrd
        '
        Me.ResGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ResGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ResGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResGrd.Location = New System.Drawing.Point(9, 42)
        Me.ResGrd.Name = "ResGrd"
        Me.ResGrd.Size = New System.Drawing.Size(180, 251)
        Me.ResGrd.TabIndex = 18
        '
        'Toolbar
        '
        Me.Toolbar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolbarCopy, Me.ToolbarSave, Me.ToolbarPrint, Me.ToolStripSeparator1, Me.ToolbarTable, Me.ToolbarExcel, Me.ToolbarWord})
        Me.Toolbar.Location = New System.Drawing.Point(9, 16)
        Me.Toolbar.Name = "Toolbar"
        Me.Toolbar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.Toolbar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.Toolbar.Size = New System.Drawing.Size(180, 26)
        Me.Toolbar.TabIndex = 25
        '
        'ToolbarCopy
        '
        Me.ToolbarCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolbarCopy.Image = CType(resources.GetObject("ToolbarCopy.Image"), System.Drawing.Image)
        Me.ToolbarCopy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolbarCopy.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolbarCopy.Name = "ToolbarCopy"
        Me.ToolbarCopy.Size = New System.Drawing.Size(23, 20)
        Me.ToolbarCopy.Text = "Copy"
        '
        'ToolbarSave
        '
        Me.ToolbarSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolbarSave.Image = CType(resources.GetObject("ToolbarSave.Image"), System.Drawing.Image)
        Me.ToolbarSave.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolbarSave.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolbarSave.Name = "ToolbarSave"
        Me.ToolbarSave.Size = New System.Drawing.Size(23, 20)
        Me.ToolbarSave.Text = "Save"
        '
        'ToolbarPrint
        '
        Me.ToolbarPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolbarPrint.Image = CType(resources.GetObject("ToolbarPrint.Image"), System.Drawing.Image)
        Me.ToolbarPrint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolbarPrint.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolbarPrint.Name = "ToolbarPrint"
        Me.ToolbarPrint.Size = New System.Drawing.Size(23, 20)
        Me.ToolbarPrint.Text = "Print"
        '
        'PolyMetsBnds
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(204, 408)
        Me.Controls.Add(Me.MainLayout)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PolyMetsBnds"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Metes & Bounds"
        Me.MainLayout.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.ResFrm.ResumeLayout(False)
        Me.ResFrm.PerformLayout()
        Me.Toolbar.ResumeLayout(False)
        Me.Toolbar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolbarTable As System.Windows.Forms.ToolStripButton
    Public WithEvents SelPol As System.Windows.Forms.Button
    Friend WithEvents ToolbarWord As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolbarExcel As System.Windows.Forms.ToolStripButton
    Friend WithEvents MainLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents HelpShow As System.Windows.Forms.Button
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents ResFrm As System.Windows.Forms.GroupBox
    Friend WithEvents ResGrd As System.Windows.Forms.DataGridView
    Friend WithEvents Toolbar As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolbarCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolbarSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolbarPrint As System.Windows.Forms.ToolStripButton
End Class

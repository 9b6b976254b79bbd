<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BlkMultiWrite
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BlkMultiWrite))
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ObjFrm = New System.Windows.Forms.GroupBox()
        Me.ObjLst = New System.Windows.Forms.CheckedListBox()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FolFrm = New System.Windows.Forms.GroupBox()
        Me.FolLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FolNam = New System.Windows.Forms.TextBox()
        Me.FolSel = New System.Windows.Forms.Button()
        Me.ProBar = New System.Windows.Forms.ProgressBar()
        Me.RepTbr = New System.Windows.Forms.ToolStrip()
        Me.SelAll = New System.Windows.Forms.ToolStripButton()
        Me.SelNon = New System.Windows.Forms.ToolStripButton()
        Me.FrmLyo.SuspendLayout()
        Me.ObjFrm.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.FolFrm.SuspendLayout()
        Me.FolLyo.SuspendLayout()
        Me.RepTbr.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.ObjFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 3)
        Me.FrmLyo.Controls.Add(Me.FolFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.ProBar, 0, 2)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 25)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(240, 420)
        Me.FrmLyo.TabIndex = 13
        '
        'ObjFrm
        '
        Me.ObjFrm.Controls.Add(Me.ObjLst)
        Me.ObjFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ObjFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ObjFrm.Location = New System.Drawing.Point(6, 6)
        Me.ObjFrm.Margin = New System.Windows.Forms.Padding(6)
        Me.ObjFrm.Name = "ObjFrm"
        Me.ObjFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.ObjFrm.Size = New System.Drawing.Size(228, 289)
        Me.ObjFrm.TabIndex = 63
        Me.ObjFrm.TabStop = False
        Me.ObjFrm.Text = "Output Objects"
        '
        'ObjLst
        '
        Me.ObjLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ObjLst.FormattingEnabled = True
        Me.ObjLst.Location = New System.Drawing.Point(6, 19)
        Me.ObjLst.Name = "ObjLst"
        Me.ObjLst.Size = New System.Drawing.Size(216, 259)
        Me.ObjLst.Sorted = True
        Me.ObjLst.TabIndex = 0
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
        Me.BtnLyo.Location = New System.Drawing.Point(3, 382)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(234, 35)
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
        Me.Accept.Size = New System.Drawing.Size(72, 29)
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
        Me.Cancel.Size = New System.Drawing.Size(72, 29)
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
        Me.ShoHlp.Size = New System.Drawing.Size(72, 29)
        Me.ShoHlp.TabIndex = 5
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'FolFrm
        '
        Me.FolFrm.AutoSize = True
        Me.FolFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FolFrm.Controls.Add(Me.FolLyo)
        Me.FolFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FolFrm.Location = New System.Drawing.Point(6, 307)
        Me.FolFrm.Margin = New System.Windows.Forms.Padding(6)
        Me.FolFrm.Name = "FolFrm"
        Me.FolFrm.Size = New System.Drawing.Size(228, 48)
        Me.FolFrm.TabIndex = 62
        Me.FolFrm.TabStop = False
        Me.FolFrm.Text = "Output Folder"
        '
        'FolLyo
        '
        Me.FolLyo.AutoSize = True
        Me.FolLyo.ColumnCount = 2
        Me.FolLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FolLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FolLyo.Controls.Add(Me.FolNam, 0, 0)
        Me.FolLyo.Controls.Add(Me.FolSel, 1, 0)
        Me.FolLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolLyo.Location = New System.Drawing.Point(3, 16)
        Me.FolLyo.Name = "FolLyo"
        Me.FolLyo.RowCount = 1
        Me.FolLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FolLyo.Size = New System.Drawing.Size(222, 29)
        Me.FolLyo.TabIndex = 0
        '
        'FolNam
        '
        Me.FolNam.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolNam.Location = New System.Drawing.Point(3, 3)
        Me.FolNam.Name = "FolNam"
        Me.FolNam.Size = New System.Drawing.Size(144, 20)
        Me.FolNam.TabIndex = 0
        '
        'FolSel
        '
        Me.FolSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FolSel.Location = New System.Drawing.Point(153, 3)
        Me.FolSel.Name = "FolSel"
        Me.FolSel.Size = New System.Drawing.Size(66, 23)
        Me.FolSel.TabIndex = 0
        Me.FolSel.Text = "Select ..."
        Me.FolSel.UseVisualStyleBackColor = True
        '
        'ProBar
        '
        Me.ProBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProBar.Location = New System.Drawing.Point(9, 364)
        Me.ProBar.Margin = New System.Windows.Forms.Padding(9, 3, 9, 3)
        Me.ProBar.Name = "ProBar"
        Me.ProBar.Size = New System.Drawing.Size(222, 12)
        Me.ProBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProBar.TabIndex = 64
        '
        'RepTbr
        '
        Me.RepTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.RepTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelAll, Me.SelNon})
        Me.RepTbr.Location = New System.Drawing.Point(0, 0)
        Me.RepTbr.Name = "RepTbr"
        Me.RepTbr.Size = New System.Drawing.Size(240, 25)
        Me.RepTbr.TabIndex = 14
        '
        'SelAll
        '
        Me.SelAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelAll.Image = CType(resources.GetObject("SelAll.Image"), System.Drawing.Image)
        Me.SelAll.ImageTransparentColor = System.Drawing.Color.White
        Me.SelAll.Name = "SelAll"
        Me.SelAll.Size = New System.Drawing.Size(23, 22)
        Me.SelAll.Text = "Select All"
        '
        'SelNon
        '
        Me.SelNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelNon.Image = CType(resources.GetObject("SelNon.Image"), System.Drawing.Image)
        Me.SelNon.ImageTransparentColor = System.Drawing.Color.White
        Me.SelNon.Name = "SelNon"
        Me.SelNon.Size = New System.Drawing.Size(23, 22)
        Me.SelNon.Text = "Clear All"
        '
        'BlkMultiWrite
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(240, 445)
        Me.Controls.Add(Me.FrmLyo)
        Me.Controls.Add(Me.RepTbr)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(215, 420)
        Me.Name = "BlkMultiWrite"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Block Multi Write"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ObjFrm.ResumeLayout(False)
        Me.BtnLyo.ResumeLayout(False)
        Me.FolFrm.ResumeLayout(False)
        Me.FolFrm.PerformLayout()
        Me.FolLyo.ResumeLayout(False)
        Me.FolLyo.PerformLayout()
        Me.RepTbr.ResumeLayout(False)
        Me.RepTbr.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents BtnLyo As TableLayoutPanel
    Public WithEvents Accept As Button
    Public WithEvents Cancel As Button
    Public WithEvents ShoHlp As Button
    Friend WithEvents RepTbr As ToolStrip
    Friend WithEvents ObjFrm As GroupBox
    Friend WithEvents FolFrm As GroupBox
    Friend WithEvents FolLyo As TableLayoutPanel
    Friend WithEvents FolNam As TextBox
    Friend WithEvents FolSel As Button
    Friend WithEvents SelAll As ToolStripButton
    Friend WithEvents SelNon As ToolStripButton
    Friend WithEvents ObjLst As CheckedListBox
    Friend WithEvents ProBar As ProgressBar
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GenReport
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GenReport))
    Me.RepTbr = New System.Windows.Forms.ToolStrip()
    Me.ToolbarSave = New System.Windows.Forms.ToolStripButton()
    Me.ToolbarPrint = New System.Windows.Forms.ToolStripButton()
    Me.ToolbarPreview = New System.Windows.Forms.ToolStripButton()
    Me.WebWin = New System.Windows.Forms.WebBrowser()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.RepTbr.SuspendLayout()
    Me.Panel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'RepTbr
    '
    Me.RepTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.RepTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolbarSave, Me.ToolbarPrint, Me.ToolbarPreview})
    Me.RepTbr.Location = New System.Drawing.Point(0, 0)
    Me.RepTbr.Name = "RepTbr"
    Me.RepTbr.Size = New System.Drawing.Size(590, 25)
    Me.RepTbr.TabIndex = 2
    Me.RepTbr.Text = "ToolStrip1"
    '
    'ToolbarSave
    '
    Me.ToolbarSave.Image = CType(resources.GetObject("ToolbarSave.Image"), System.Drawing.Image)
    Me.ToolbarSave.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.ToolbarSave.ImageTransparentColor = System.Drawing.Color.White
    Me.ToolbarSave.Name = "ToolbarSave"
    Me.ToolbarSave.Size = New System.Drawing.Size(51, 22)
    Me.ToolbarSave.Text = "Save"
    '
    'ToolbarPrint
    '
    Me.ToolbarPrint.Image = CType(resources.GetObject("ToolbarPrint.Image"), System.Drawing.Image)
    Me.ToolbarPrint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.ToolbarPrint.ImageTransparentColor = System.Drawing.Color.White
    Me.ToolbarPrint.Name = "ToolbarPrint"
    Me.ToolbarPrint.Size = New System.Drawing.Size(52, 22)
    Me.ToolbarPrint.Text = "Print"
    '
    'ToolbarPreview
    '
    Me.ToolbarPreview.Image = CType(resources.GetObject("ToolbarPreview.Image"), System.Drawing.Image)
    Me.ToolbarPreview.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.ToolbarPreview.ImageTransparentColor = System.Drawing.Color.White
    Me.ToolbarPreview.Name = "ToolbarPreview"
    Me.ToolbarPreview.Size = New System.Drawing.Size(68, 22)
    Me.ToolbarPreview.Text = "Preview"
    '
    'WebWin
    '
    Me.WebWin.Dock = System.Windows.Forms.DockStyle.Fill
    Me.WebWin.Location = New System.Drawing.Point(0, 0)
    Me.WebWin.MinimumSize = New System.Drawing.Size(20, 20)
    Me.WebWin.Name = "WebWin"
    Me.WebWin.Size = New System.Drawing.Size(586, 741)
    Me.WebWin.TabIndex = 0
    '
    'Panel1
    '
    Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.Panel1.Controls.Add(Me.WebWin)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Panel1.Location = New System.Drawing.Point(0, 25)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(590, 745)
    Me.Panel1.TabIndex = 3
    '
    'GenReport
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(590, 770)
    Me.Controls.Add(Me.Panel1)
    Me.Controls.Add(Me.RepTbr)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "GenReport"
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "AlreMex Report Viewer"
    Me.RepTbr.ResumeLayout(False)
    Me.RepTbr.PerformLayout()
    Me.Panel1.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents RepTbr As System.Windows.Forms.ToolStrip
  Friend WithEvents ToolbarPrint As System.Windows.Forms.ToolStripButton
  Friend WithEvents WebWin As System.Windows.Forms.WebBrowser
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents ToolbarSave As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolbarPreview As System.Windows.Forms.ToolStripButton
End Class

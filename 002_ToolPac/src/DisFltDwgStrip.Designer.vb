<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisFltDwgStrip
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DisFltDwgStrip))
        Me.TabStr = New System.Windows.Forms.TabControl()
        Me.StrMnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AlignmentFlyout = New System.Windows.Forms.ToolStripMenuItem()
        Me.AliAut = New System.Windows.Forms.ToolStripMenuItem()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.AliLft = New System.Windows.Forms.ToolStripMenuItem()
        Me.AliRgt = New System.Windows.Forms.ToolStripMenuItem()
        Me.AliTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.AliBot = New System.Windows.Forms.ToolStripMenuItem()
        Me.StrImg = New System.Windows.Forms.ImageList(Me.components)
        Me.StrMnu.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabStr
        '
        Me.TabStr.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.TabStr.ContextMenuStrip = Me.StrMnu
        Me.TabStr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabStr.ImageList = Me.StrImg
        Me.TabStr.Location = New System.Drawing.Point(0, 0)
        Me.TabStr.Margin = New System.Windows.Forms.Padding(0)
        Me.TabStr.Multiline = True
        Me.TabStr.Name = "TabStr"
        Me.TabStr.Padding = New System.Drawing.Point(0, 0)
        Me.TabStr.SelectedIndex = 0
        Me.TabStr.ShowToolTips = True
        Me.TabStr.Size = New System.Drawing.Size(492, 91)
        Me.TabStr.TabIndex = 0
        Me.TabStr.TabStop = False
        '
        'StrMnu
        '
        Me.StrMnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AlignmentFlyout})
        Me.StrMnu.Name = "StrMnu"
        Me.StrMnu.Size = New System.Drawing.Size(131, 26)
        '
        'AlignmentFlyout
        '
        Me.AlignmentFlyout.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AliAut, Me.SepOne, Me.AliLft, Me.AliRgt, Me.AliTop, Me.AliBot})
        Me.AlignmentFlyout.Name = "AlignmentFlyout"
        Me.AlignmentFlyout.Size = New System.Drawing.Size(130, 22)
        Me.AlignmentFlyout.Text = "Alignment"
        '
        'AliAut
        '
        Me.AliAut.Checked = True
        Me.AliAut.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AliAut.Name = "AliAut"
        Me.AliAut.Size = New System.Drawing.Size(114, 22)
        Me.AliAut.Text = "Auto"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(111, 6)
        '
        'AliLft
        '
        Me.AliLft.Name = "AliLft"
        Me.AliLft.Size = New System.Drawing.Size(114, 22)
        Me.AliLft.Text = "Left"
        '
        'AliRgt
        '
        Me.AliRgt.Name = "AliRgt"
        Me.AliRgt.Size = New System.Drawing.Size(114, 22)
        Me.AliRgt.Text = "Right"
        '
        'AliTop
        '
        Me.AliTop.Name = "AliTop"
        Me.AliTop.Size = New System.Drawing.Size(114, 22)
        Me.AliTop.Text = "Top"
        '
        'AliBot
        '
        Me.AliBot.Name = "AliBot"
        Me.AliBot.Size = New System.Drawing.Size(114, 22)
        Me.AliBot.Text = "Bottom"
        '
        'StrImg
        '
        Me.StrImg.ImageStream = CType(resources.GetObject("StrImg.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.StrImg.TransparentColor = System.Drawing.Color.White
        Me.StrImg.Images.SetKeyName(0, "!gr-check.bmp")
        Me.StrImg.Images.SetKeyName(1, "!rd-exclam.bmp")
        '
        'DisFltDwgStrip
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabStr)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "DisFltDwgStrip"
        Me.Size = New System.Drawing.Size(492, 91)
        Me.StrMnu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabStr As System.Windows.Forms.TabControl
    Friend WithEvents StrImg As System.Windows.Forms.ImageList
    Friend WithEvents StrMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AlignmentFlyout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AliLft As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AliRgt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AliTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AliBot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AliAut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ImgBrowse
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.StaStr = New System.Windows.Forms.StatusStrip()
        Me.FilLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PicBox = New System.Windows.Forms.PictureBox()
        Me.StaStr.SuspendLayout
        Me.SuspendLayout
        '
        'StaStr
        '
        Me.StaStr.BackColor = System.Drawing.Color.Transparent
        Me.StaStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FilLbl})
        Me.StaStr.Location = New System.Drawing.Point(0, 333)
        Me.StaStr.Name = "StaStr"
        Me.StaStr.Size = New System.Drawing.Size(226, 22)
        Me.StaStr.SizingGrip = false
        Me.StaStr.TabIndex = 1
        '
        'FilLbl
        '
        Me.FilLbl.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom),System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.FilLbl.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.FilLbl.Name = "FilLbl"
        Me.FilLbl.Size = New System.Drawing.Size(23, 17)
        Me.FilLbl.Text = "..."
        '
        'PicBox
        '
        Me.PicBox.BackColor = System.Drawing.Color.White
        Me.PicBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicBox.Location = New System.Drawing.Point(0, 0)
        Me.PicBox.Name = "PicBox"
        Me.PicBox.Size = New System.Drawing.Size(226, 333)
        Me.PicBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PicBox.TabIndex = 2
        Me.PicBox.TabStop = false
        '
        'ImgBrowse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PicBox)
        Me.Controls.Add(Me.StaStr)
        Me.Name = "ImgBrowse"
        Me.Size = New System.Drawing.Size(226, 355)
        Me.StaStr.ResumeLayout(false)
        Me.StaStr.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents StaStr As StatusStrip
    Friend WithEvents FilLbl As ToolStripStatusLabel
    Friend WithEvents PicBox As PictureBox
End Class

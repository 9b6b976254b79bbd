<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImgBrowse
    Inherits System.Windows.Forms.UserControl

    'UserControl obsahuje metodu Dispose pro uvolnění prostředků, seznam komponent, které jsou připojeny ke správci 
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

    'Vyžadováno Návrhářem Windows Forms
    Private components As System.ComponentModel.IContainer

    ' Poznámka: Následující procedura je vyžadována Návrhářem Windows Forms
    'Pro úpravy se dá použít Návrhář Windows Form.  
    'Neupravovat pomocí editoru kódu.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.StaStr = New System.Windows.Forms.StatusStrip()
        Me.FilLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PicBox = New System.Windows.Forms.PictureBox()
        Me.StaStr.SuspendLayout()
        Me.SuspendLayout()
        '
        'StaStr
        '
        Me.StaStr.BackColor = System.Drawing.Color.Transparent
        Me.StaStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FilLbl})
        Me.StaStr.Location = New System.Drawing.Point(0, 333)
        Me.StaStr.Name = "StaStr"
        Me.StaStr.Size = New System.Drawing.Size(226, 22)
        Me.StaStr.SizingGrip = False
        Me.StaStr.TabIndex = 1
        '
        'FilLbl
        '
        Me.FilLbl.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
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
        Me.PicBox.TabStop = False
        '
        'ImgBrowse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PicBox)
        Me.Controls.Add(Me.StaStr)
        Me.Name = "ImgBrowse"
        Me.Size = New System.Drawing.Size(226, 355)
        Me.StaStr.ResumeLayout(False)
        Me.StaStr.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StaStr As System.Windows.Forms.StatusStrip
    Friend WithEvents FilLbl As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PicBox As System.Windows.Forms.PictureBox

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LtypeScale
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
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TxtInc = New System.Windows.Forms.TextBox
        Me.TxtScl = New System.Windows.Forms.TextBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.ShoHlp = New System.Windows.Forms.Button
        Me.ValDec = New System.Windows.Forms.Button
        Me.ValInc = New System.Windows.Forms.Button
        Me.Process = New System.Windows.Forms.Button
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        'Label2
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(11, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 18)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "LTSCALE:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        'Label1
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(11, 50)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 18)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Increment:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        'TxtInc
        Me.TxtInc.AcceptsReturn = True
        Me.TxtInc.BackColor = System.Drawing.SystemColors.Window
        Me.TxtInc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtInc.Location = New System.Drawing.Point(74, 47)
        Me.TxtInc.MaxLength = 0
        Me.TxtInc.Name = "TxtInc"
        Me.TxtInc.Size = New System.Drawing.Size(75, 20)
        Me.TxtInc.TabIndex = 3
        'TxtScl
        Me.TxtScl.AcceptsReturn = True
        Me.TxtScl.BackColor = System.Drawing.SystemColors.Window
        Me.TxtScl.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtScl.Location = New System.Drawing.Point(74, 17)
        Me.TxtScl.MaxLength = 0
        Me.TxtScl.Name = "TxtScl"
        Me.TxtScl.Size = New System.Drawing.Size(75, 20)
        Me.TxtScl.TabIndex = 4
        'Frame1
        Me.Frame1.Controls.Add(Me.ShoHlp)
        Me.Frame1.Controls.Add(Me.ValDec)
        Me.Frame1.Controls.Add(Me.ValInc)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.TxtInc)
        Me.Frame1.Controls.Add(Me.TxtScl)
        Me.Frame1.Controls.Add(Me.Process)
        Me.Frame1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame1.Location = New System.Drawing.Point(6, 6)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(229, 78)
        Me.Frame1.TabIndex = 1
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Parameters"
        'ShoHlp
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(201, 46)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(21, 21)
        Me.ShoHlp.TabIndex = 6
        Me.ShoHlp.Text = "?"
        Me.ShoHlp.UseVisualStyleBackColor = True
        'ValDec
        Me.ValDec.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ValDec.Location = New System.Drawing.Point(155, 46)
        Me.ValDec.Name = "ValDec"
        Me.ValDec.Size = New System.Drawing.Size(21, 21)
        Me.ValDec.TabIndex = 3
        Me.ValDec.Text = "<"
        Me.ValDec.UseVisualStyleBackColor = True
        'ValInc
        Me.ValInc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ValInc.Location = New System.Drawing.Point(177, 46)
        Me.ValInc.Name = "ValInc"
        Me.ValInc.Size = New System.Drawing.Size(21, 21)
        Me.ValInc.TabIndex = 2
        Me.ValInc.Text = ">"
        Me.ValInc.UseVisualStyleBackColor = True
        'Process
        Me.Process.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Process.Location = New System.Drawing.Point(152, 17)
        Me.Process.Name = "Process"
        Me.Process.Size = New System.Drawing.Size(64, 24)
        Me.Process.TabIndex = 5
        Me.Process.Text = "UPDATE"
        Me.Process.UseVisualStyleBackColor = True
        'LtypeScale
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(244, 92)
        Me.Controls.Add(Me.Frame1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LtypeScale"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Linetype Scale"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents TxtInc As System.Windows.Forms.TextBox
    Public WithEvents TxtScl As System.Windows.Forms.TextBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Process As System.Windows.Forms.Button
    Friend WithEvents ValInc As System.Windows.Forms.Button
    Friend WithEvents ValDec As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button

End Class

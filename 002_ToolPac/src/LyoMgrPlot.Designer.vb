<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LyoMgrPlot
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
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.CpyCnt = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PltCfg = New System.Windows.Forms.ComboBox()
        Me.CpyLbl = New System.Windows.Forms.Label()
        Me.PltFil = New System.Windows.Forms.CheckBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.FolOth = New System.Windows.Forms.RadioButton()
        Me.FolDwg = New System.Windows.Forms.RadioButton()
        Me.FolSel = New System.Windows.Forms.Button()
        Me.UseFol = New System.Windows.Forms.TextBox()
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Accept
        '
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(149, 225)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(80, 27)
        Me.Accept.TabIndex = 4
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(235, 225)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(80, 27)
        Me.Cancel.TabIndex = 5
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.CpyCnt)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.PltCfg)
        Me.Frame1.Controls.Add(Me.CpyLbl)
        Me.Frame1.Controls.Add(Me.PltFil)
        Me.Frame1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame1.Location = New System.Drawing.Point(6, 6)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(448, 108)
        Me.Frame1.TabIndex = 6
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Settings"
        '
        'CpyCnt
        '
        Me.CpyCnt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CpyCnt.FormattingEnabled = True
        Me.CpyCnt.Location = New System.Drawing.Point(116, 73)
        Me.CpyCnt.Name = "CpyCnt"
        Me.CpyCnt.Size = New System.Drawing.Size(62, 21)
        Me.CpyCnt.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(10, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Config:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PltCfg
        '
        Me.PltCfg.BackColor = System.Drawing.SystemColors.Window
        Me.PltCfg.Location = New System.Drawing.Point(54, 20)
        Me.PltCfg.Name = "PltCfg"
        Me.PltCfg.Size = New System.Drawing.Size(384, 21)
        Me.PltCfg.TabIndex = 1
        '
        'CpyLbl
        '
        Me.CpyLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CpyLbl.Location = New System.Drawing.Point(14, 76)
        Me.CpyLbl.Name = "CpyLbl"
        Me.CpyLbl.Size = New System.Drawing.Size(96, 20)
        Me.CpyLbl.TabIndex = 2
        Me.CpyLbl.Text = "Number of Copies:"
        '
        'PltFil
        '
        Me.PltFil.AutoSize = True
        Me.PltFil.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PltFil.Location = New System.Drawing.Point(14, 48)
        Me.PltFil.Name = "PltFil"
        Me.PltFil.Size = New System.Drawing.Size(85, 18)
        Me.PltFil.TabIndex = 5
        Me.PltFil.Text = "Plot To File"
        Me.PltFil.UseVisualStyleBackColor = True
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.FolOth)
        Me.Frame2.Controls.Add(Me.FolDwg)
        Me.Frame2.Controls.Add(Me.FolSel)
        Me.Frame2.Controls.Add(Me.UseFol)
        Me.Frame2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame2.Location = New System.Drawing.Point(6, 120)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(448, 99)
        Me.Frame2.TabIndex = 7
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Plot File Folder"
        '
        'FolOth
        '
        Me.FolOth.AutoSize = True
        Me.FolOth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FolOth.Location = New System.Drawing.Point(14, 43)
        Me.FolOth.Name = "FolOth"
        Me.FolOth.Size = New System.Drawing.Size(89, 18)
        Me.FolOth.TabIndex = 5
        Me.FolOth.Text = "Other Folder"
        Me.FolOth.UseVisualStyleBackColor = True
        '
        'FolDwg
        '
        Me.FolDwg.AutoSize = True
        Me.FolDwg.Checked = True
        Me.FolDwg.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FolDwg.Location = New System.Drawing.Point(14, 23)
        Me.FolDwg.Name = "FolDwg"
        Me.FolDwg.Size = New System.Drawing.Size(102, 18)
        Me.FolDwg.TabIndex = 4
        Me.FolDwg.TabStop = True
        Me.FolDwg.Text = "Drawing Folder"
        Me.FolDwg.UseVisualStyleBackColor = True
        '
        'FolSel
        '
        Me.FolSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FolSel.Location = New System.Drawing.Point(366, 64)
        Me.FolSel.Name = "FolSel"
        Me.FolSel.Size = New System.Drawing.Size(72, 24)
        Me.FolSel.TabIndex = 0
        Me.FolSel.Text = "Select ..."
        Me.FolSel.UseVisualStyleBackColor = True
        '
        'UseFol
        '
        Me.UseFol.AcceptsReturn = True
        Me.UseFol.BackColor = System.Drawing.SystemColors.Window
        Me.UseFol.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.UseFol.Location = New System.Drawing.Point(26, 66)
        Me.UseFol.MaxLength = 0
        Me.UseFol.Name = "UseFol"
        Me.UseFol.Size = New System.Drawing.Size(336, 20)
        Me.UseFol.TabIndex = 3
        '
        'LyoMgrPlot
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(461, 260)
        Me.Controls.Add(Me.Accept)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LyoMgrPlot"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Plot Selected Layouts"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents Accept As Button
    Public WithEvents Cancel As Button
    Public WithEvents Frame1 As GroupBox
    Friend WithEvents CpyCnt As ComboBox
    Public WithEvents Label1 As Label
    Public WithEvents PltCfg As ComboBox
    Public WithEvents CpyLbl As Label
    Public WithEvents PltFil As CheckBox
    Public WithEvents Frame2 As GroupBox
    Public WithEvents FolSel As Button
    Public WithEvents UseFol As TextBox
    Friend WithEvents FolOth As RadioButton
    Friend WithEvents FolDwg As RadioButton
End Class

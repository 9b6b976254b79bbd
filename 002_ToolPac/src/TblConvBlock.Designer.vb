<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TblConvBlock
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
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.BlkSel = New System.Windows.Forms.Button()
        Me.SrtSet = New System.Windows.Forms.CheckBox()
        Me.TopHdr = New System.Windows.Forms.CheckBox()
        Me.BlkFlt = New System.Windows.Forms.ComboBox()
        Me.BlkRes = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.TblSty = New System.Windows.Forms.ComboBox()
        Me.TblTit = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Help = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.BlkSel)
        Me.Frame1.Controls.Add(Me.SrtSet)
        Me.Frame1.Controls.Add(Me.TopHdr)
        Me.Frame1.Controls.Add(Me.BlkFlt)
        Me.Frame1.Controls.Add(Me.BlkRes)
        Me.Frame1.Controls.Add(Me.Label9)
        Me.Frame1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame1.Location = New System.Drawing.Point(6, 6)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(516, 72)
        Me.Frame1.TabIndex = 27
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Block Selection"
        '
        'BlkSel
        '
        Me.BlkSel.BackColor = System.Drawing.SystemColors.Control
        Me.BlkSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BlkSel.Location = New System.Drawing.Point(250, 14)
        Me.BlkSel.Name = "BlkSel"
        Me.BlkSel.Size = New System.Drawing.Size(87, 25)
        Me.BlkSel.TabIndex = 7
        Me.BlkSel.Text = "< Select"
        Me.BlkSel.UseVisualStyleBackColor = True
        '
        'SrtSet
        '
        Me.SrtSet.AutoSize = True
        Me.SrtSet.BackColor = System.Drawing.SystemColors.Control
        Me.SrtSet.Checked = True
        Me.SrtSet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SrtSet.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SrtSet.Location = New System.Drawing.Point(10, 44)
        Me.SrtSet.Name = "SrtSet"
        Me.SrtSet.Size = New System.Drawing.Size(164, 18)
        Me.SrtSet.TabIndex = 2
        Me.SrtSet.Text = "Sort Selection Set on Y Axis"
        Me.SrtSet.UseVisualStyleBackColor = False
        '
        'TopHdr
        '
        Me.TopHdr.AutoSize = True
        Me.TopHdr.BackColor = System.Drawing.SystemColors.Control
        Me.TopHdr.Checked = True
        Me.TopHdr.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TopHdr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TopHdr.Location = New System.Drawing.Point(186, 44)
        Me.TopHdr.Name = "TopHdr"
        Me.TopHdr.Size = New System.Drawing.Size(158, 18)
        Me.TopHdr.TabIndex = 3
        Me.TopHdr.Text = "Include Tag Name Header"
        Me.TopHdr.UseVisualStyleBackColor = False
        '
        'BlkFlt
        '
        Me.BlkFlt.BackColor = System.Drawing.SystemColors.Window
        Me.BlkFlt.Location = New System.Drawing.Point(55, 17)
        Me.BlkFlt.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.BlkFlt.Name = "BlkFlt"
        Me.BlkFlt.Size = New System.Drawing.Size(189, 21)
        Me.BlkFlt.TabIndex = 5
        '
        'BlkRes
        '
        Me.BlkRes.BackColor = System.Drawing.SystemColors.Control
        Me.BlkRes.Location = New System.Drawing.Point(346, 20)
        Me.BlkRes.Name = "BlkRes"
        Me.BlkRes.Size = New System.Drawing.Size(158, 16)
        Me.BlkRes.TabIndex = 1
        Me.BlkRes.Text = "."
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label9.Location = New System.Drawing.Point(10, 20)
        Me.Label9.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(41, 16)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Filter:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Accept
        '
        Me.Accept.BackColor = System.Drawing.SystemColors.Control
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(133, 166)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(87, 28)
        Me.Accept.TabIndex = 29
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(225, 166)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(87, 28)
        Me.Cancel.TabIndex = 30
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.TblSty)
        Me.Frame3.Controls.Add(Me.TblTit)
        Me.Frame3.Controls.Add(Me.Label5)
        Me.Frame3.Controls.Add(Me.Label8)
        Me.Frame3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame3.Location = New System.Drawing.Point(6, 84)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(516, 76)
        Me.Frame3.TabIndex = 32
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Table Specifications"
        '
        'TblSty
        '
        Me.TblSty.BackColor = System.Drawing.SystemColors.Window
        Me.TblSty.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TblSty.Location = New System.Drawing.Point(78, 20)
        Me.TblSty.Name = "TblSty"
        Me.TblSty.Size = New System.Drawing.Size(168, 21)
        Me.TblSty.TabIndex = 22
        '
        'TblTit
        '
        Me.TblTit.AcceptsReturn = True
        Me.TblTit.BackColor = System.Drawing.SystemColors.Window
        Me.TblTit.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TblTit.Location = New System.Drawing.Point(78, 44)
        Me.TblTit.MaxLength = 0
        Me.TblTit.Name = "TblTit"
        Me.TblTit.Size = New System.Drawing.Size(426, 20)
        Me.TblTit.TabIndex = 25
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Location = New System.Drawing.Point(9, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 16)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "Table Style:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Location = New System.Drawing.Point(9, 48)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 16)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "Title Text:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Help
        '
        Me.Help.BackColor = System.Drawing.SystemColors.Control
        Me.Help.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Help.Location = New System.Drawing.Point(317, 166)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(87, 28)
        Me.Help.TabIndex = 33
        Me.Help.Text = "Help"
        Me.Help.UseVisualStyleBackColor = True
        '
        'TblConvBlock
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(528, 203)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Accept)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Help)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TblConvBlock"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Convert Attributes to Table"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Frame1 As GroupBox
    Public WithEvents BlkSel As Button
    Public WithEvents SrtSet As CheckBox
    Public WithEvents TopHdr As CheckBox
    Public WithEvents BlkFlt As ComboBox
    Public WithEvents BlkRes As Label
    Public WithEvents Label9 As Label
    Public WithEvents Accept As Button
    Public WithEvents Cancel As Button
    Public WithEvents Frame3 As GroupBox
    Public WithEvents TblSty As ComboBox
    Public WithEvents TblTit As TextBox
    Public WithEvents Label5 As Label
    Public WithEvents Help As Button
    Public WithEvents Label8 As Label
End Class

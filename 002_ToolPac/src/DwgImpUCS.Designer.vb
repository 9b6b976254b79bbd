<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DwgImpUCS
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
        Me.XaxHor = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.OrgHor = New System.Windows.Forms.Label()
        Me.OrgVer = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.XaxVer = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.YaxHor = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.XaxElv = New System.Windows.Forms.Label()
        Me.YaxVer = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Frame15 = New System.Windows.Forms.GroupBox()
        Me.YaxElv = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.PrcFil = New System.Windows.Forms.Label()
        Me.FilSel = New System.Windows.Forms.Button()
        Me.Frame11 = New System.Windows.Forms.GroupBox()
        Me.UcsLst = New System.Windows.Forms.ListBox()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.OrgElv = New System.Windows.Forms.Label()
        Me.Frame13 = New System.Windows.Forms.GroupBox()
        Me.Frame14 = New System.Windows.Forms.GroupBox()
        Me.Help = New System.Windows.Forms.Button()
        Me.Frame15.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame11.SuspendLayout()
        Me.Frame13.SuspendLayout()
        Me.Frame14.SuspendLayout()
        Me.SuspendLayout()
        '
        'XaxHor
        '
        Me.XaxHor.BackColor = System.Drawing.SystemColors.Control
        Me.XaxHor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.XaxHor.Location = New System.Drawing.Point(54, 20)
        Me.XaxHor.Name = "XaxHor"
        Me.XaxHor.Size = New System.Drawing.Size(136, 16)
        Me.XaxHor.TabIndex = 1
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label13.Location = New System.Drawing.Point(10, 20)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(40, 16)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "X:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'OrgHor
        '
        Me.OrgHor.BackColor = System.Drawing.SystemColors.Control
        Me.OrgHor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OrgHor.Location = New System.Drawing.Point(54, 20)
        Me.OrgHor.Name = "OrgHor"
        Me.OrgHor.Size = New System.Drawing.Size(136, 16)
        Me.OrgHor.TabIndex = 1
        '
        'OrgVer
        '
        Me.OrgVer.BackColor = System.Drawing.SystemColors.Control
        Me.OrgVer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OrgVer.Location = New System.Drawing.Point(54, 40)
        Me.OrgVer.Name = "OrgVer"
        Me.OrgVer.Size = New System.Drawing.Size(136, 16)
        Me.OrgVer.TabIndex = 2
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label16.Location = New System.Drawing.Point(10, 40)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(40, 16)
        Me.Label16.TabIndex = 3
        Me.Label16.Text = "Y:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'XaxVer
        '
        Me.XaxVer.BackColor = System.Drawing.SystemColors.Control
        Me.XaxVer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.XaxVer.Location = New System.Drawing.Point(54, 40)
        Me.XaxVer.Name = "XaxVer"
        Me.XaxVer.Size = New System.Drawing.Size(136, 16)
        Me.XaxVer.TabIndex = 2
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label20.Location = New System.Drawing.Point(10, 40)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(40, 16)
        Me.Label20.TabIndex = 3
        Me.Label20.Text = "Y:"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label27.Location = New System.Drawing.Point(10, 60)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(40, 16)
        Me.Label27.TabIndex = 4
        Me.Label27.Text = "Z:"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label21.Location = New System.Drawing.Point(10, 60)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(40, 16)
        Me.Label21.TabIndex = 4
        Me.Label21.Text = "Z:"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label22.Location = New System.Drawing.Point(10, 20)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(40, 16)
        Me.Label22.TabIndex = 0
        Me.Label22.Text = "X:"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'YaxHor
        '
        Me.YaxHor.BackColor = System.Drawing.SystemColors.Control
        Me.YaxHor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.YaxHor.Location = New System.Drawing.Point(54, 20)
        Me.YaxHor.Name = "YaxHor"
        Me.YaxHor.Size = New System.Drawing.Size(136, 16)
        Me.YaxHor.TabIndex = 1
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label25.Location = New System.Drawing.Point(10, 40)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(40, 16)
        Me.Label25.TabIndex = 3
        Me.Label25.Text = "Y:"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'XaxElv
        '
        Me.XaxElv.BackColor = System.Drawing.SystemColors.Control
        Me.XaxElv.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.XaxElv.Location = New System.Drawing.Point(54, 60)
        Me.XaxElv.Name = "XaxElv"
        Me.XaxElv.Size = New System.Drawing.Size(136, 16)
        Me.XaxElv.TabIndex = 5
        '
        'YaxVer
        '
        Me.YaxVer.BackColor = System.Drawing.SystemColors.Control
        Me.YaxVer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.YaxVer.Location = New System.Drawing.Point(54, 40)
        Me.YaxVer.Name = "YaxVer"
        Me.YaxVer.Size = New System.Drawing.Size(136, 16)
        Me.YaxVer.TabIndex = 2
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label26.Location = New System.Drawing.Point(10, 60)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(40, 16)
        Me.Label26.TabIndex = 4
        Me.Label26.Text = "Z:"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Frame15
        '
        Me.Frame15.BackColor = System.Drawing.SystemColors.Control
        Me.Frame15.Controls.Add(Me.Label22)
        Me.Frame15.Controls.Add(Me.YaxHor)
        Me.Frame15.Controls.Add(Me.YaxVer)
        Me.Frame15.Controls.Add(Me.Label25)
        Me.Frame15.Controls.Add(Me.Label26)
        Me.Frame15.Controls.Add(Me.YaxElv)
        Me.Frame15.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame15.Location = New System.Drawing.Point(278, 240)
        Me.Frame15.Name = "Frame15"
        Me.Frame15.Size = New System.Drawing.Size(200, 84)
        Me.Frame15.TabIndex = 14
        Me.Frame15.TabStop = False
        Me.Frame15.Text = "YAxis"
        '
        'YaxElv
        '
        Me.YaxElv.BackColor = System.Drawing.SystemColors.Control
        Me.YaxElv.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.YaxElv.Location = New System.Drawing.Point(54, 60)
        Me.YaxElv.Name = "YaxElv"
        Me.YaxElv.Size = New System.Drawing.Size(136, 16)
        Me.YaxElv.TabIndex = 5
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label9.Location = New System.Drawing.Point(10, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(26, 13)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "File:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label17.Location = New System.Drawing.Point(10, 20)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(40, 16)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "X:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Label9)
        Me.Frame1.Controls.Add(Me.PrcFil)
        Me.Frame1.Controls.Add(Me.FilSel)
        Me.Frame1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame1.Location = New System.Drawing.Point(6, 6)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(472, 52)
        Me.Frame1.TabIndex = 8
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Source Drawing"
        '
        'PrcFil
        '
        Me.PrcFil.BackColor = System.Drawing.SystemColors.Control
        Me.PrcFil.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrcFil.Location = New System.Drawing.Point(38, 24)
        Me.PrcFil.Name = "PrcFil"
        Me.PrcFil.Size = New System.Drawing.Size(356, 16)
        Me.PrcFil.TabIndex = 1
        '
        'FilSel
        '
        Me.FilSel.BackColor = System.Drawing.SystemColors.Control
        Me.FilSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FilSel.Location = New System.Drawing.Point(398, 16)
        Me.FilSel.Name = "FilSel"
        Me.FilSel.Size = New System.Drawing.Size(64, 25)
        Me.FilSel.TabIndex = 2
        Me.FilSel.Text = "Select ..."
        Me.FilSel.UseVisualStyleBackColor = True
        '
        'Frame11
        '
        Me.Frame11.BackColor = System.Drawing.SystemColors.Control
        Me.Frame11.Controls.Add(Me.UcsLst)
        Me.Frame11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame11.Location = New System.Drawing.Point(6, 64)
        Me.Frame11.Name = "Frame11"
        Me.Frame11.Size = New System.Drawing.Size(264, 260)
        Me.Frame11.TabIndex = 9
        Me.Frame11.TabStop = False
        Me.Frame11.Text = "UCSs Found"
        '
        'UcsLst
        '
        Me.UcsLst.BackColor = System.Drawing.SystemColors.Window
        Me.UcsLst.Location = New System.Drawing.Point(10, 20)
        Me.UcsLst.Name = "UcsLst"
        Me.UcsLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.UcsLst.Size = New System.Drawing.Size(245, 225)
        Me.UcsLst.TabIndex = 0
        '
        'Accept
        '
        Me.Accept.BackColor = System.Drawing.SystemColors.Control
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(102, 332)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(88, 28)
        Me.Accept.TabIndex = 10
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(196, 332)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(88, 28)
        Me.Cancel.TabIndex = 11
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'OrgElv
        '
        Me.OrgElv.BackColor = System.Drawing.SystemColors.Control
        Me.OrgElv.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OrgElv.Location = New System.Drawing.Point(54, 60)
        Me.OrgElv.Name = "OrgElv"
        Me.OrgElv.Size = New System.Drawing.Size(136, 16)
        Me.OrgElv.TabIndex = 5
        '
        'Frame13
        '
        Me.Frame13.BackColor = System.Drawing.SystemColors.Control
        Me.Frame13.Controls.Add(Me.Label13)
        Me.Frame13.Controls.Add(Me.OrgHor)
        Me.Frame13.Controls.Add(Me.OrgVer)
        Me.Frame13.Controls.Add(Me.Label16)
        Me.Frame13.Controls.Add(Me.Label27)
        Me.Frame13.Controls.Add(Me.OrgElv)
        Me.Frame13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame13.Location = New System.Drawing.Point(278, 64)
        Me.Frame13.Name = "Frame13"
        Me.Frame13.Size = New System.Drawing.Size(200, 84)
        Me.Frame13.TabIndex = 12
        Me.Frame13.TabStop = False
        Me.Frame13.Text = "Origin"
        '
        'Frame14
        '
        Me.Frame14.BackColor = System.Drawing.SystemColors.Control
        Me.Frame14.Controls.Add(Me.Label17)
        Me.Frame14.Controls.Add(Me.XaxHor)
        Me.Frame14.Controls.Add(Me.XaxVer)
        Me.Frame14.Controls.Add(Me.Label20)
        Me.Frame14.Controls.Add(Me.Label21)
        Me.Frame14.Controls.Add(Me.XaxElv)
        Me.Frame14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame14.Location = New System.Drawing.Point(278, 152)
        Me.Frame14.Name = "Frame14"
        Me.Frame14.Size = New System.Drawing.Size(200, 84)
        Me.Frame14.TabIndex = 13
        Me.Frame14.TabStop = False
        Me.Frame14.Text = "XAxis"
        '
        'Help
        '
        Me.Help.BackColor = System.Drawing.SystemColors.Control
        Me.Help.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Help.Location = New System.Drawing.Point(290, 332)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(88, 28)
        Me.Help.TabIndex = 15
        Me.Help.Text = "Help"
        Me.Help.UseVisualStyleBackColor = True
        '
        'DwgImpUCS
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(485, 368)
        Me.Controls.Add(Me.Frame15)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame11)
        Me.Controls.Add(Me.Accept)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.Frame13)
        Me.Controls.Add(Me.Frame14)
        Me.Controls.Add(Me.Help)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DwgImpUCS"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac UCS Import"
        Me.Frame15.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame11.ResumeLayout(False)
        Me.Frame13.ResumeLayout(False)
        Me.Frame14.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents XaxHor As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents OrgHor As System.Windows.Forms.Label
    Public WithEvents OrgVer As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents XaxVer As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents YaxHor As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents XaxElv As System.Windows.Forms.Label
    Public WithEvents YaxVer As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Frame15 As System.Windows.Forms.GroupBox
    Public WithEvents YaxElv As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents PrcFil As System.Windows.Forms.Label
    Public WithEvents FilSel As System.Windows.Forms.Button
    Public WithEvents Frame11 As System.Windows.Forms.GroupBox
    Public WithEvents UcsLst As System.Windows.Forms.ListBox
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents OrgElv As System.Windows.Forms.Label
    Public WithEvents Frame13 As System.Windows.Forms.GroupBox
    Public WithEvents Frame14 As System.Windows.Forms.GroupBox
    Public WithEvents Help As System.Windows.Forms.Button
End Class

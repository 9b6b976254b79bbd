<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AppIdDelete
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
        Me.LstFrm = New System.Windows.Forms.GroupBox()
        Me.ProcessLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.SelectLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.SelAll = New System.Windows.Forms.Button()
        Me.ClrAll = New System.Windows.Forms.Button()
        Me.AppLst = New System.Windows.Forms.CheckedListBox()
        Me.PrcSel = New System.Windows.Forms.RadioButton()
        Me.PrcAll = New System.Windows.Forms.RadioButton()
        Me.ButtonLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Help = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.LstFrm.SuspendLayout()
        Me.ProcessLayout.SuspendLayout()
        Me.SelectLayout.SuspendLayout()
        Me.ButtonLayout.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LstFrm
        '
        Me.LstFrm.Controls.Add(Me.ProcessLayout)
        Me.LstFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LstFrm.Location = New System.Drawing.Point(3, 3)
        Me.LstFrm.Name = "LstFrm"
        Me.LstFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 3)
        Me.LstFrm.Size = New System.Drawing.Size(266, 474)
        Me.LstFrm.TabIndex = 12
        Me.LstFrm.TabStop = False
        Me.LstFrm.Text = "Process IDs"
        '
        'ProcessLayout
        '
        Me.ProcessLayout.ColumnCount = 1
        Me.ProcessLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ProcessLayout.Controls.Add(Me.SelectLayout, 0, 3)
        Me.ProcessLayout.Controls.Add(Me.AppLst, 0, 2)
        Me.ProcessLayout.Controls.Add(Me.PrcSel, 0, 1)
        Me.ProcessLayout.Controls.Add(Me.PrcAll, 0, 0)
        Me.ProcessLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProcessLayout.Location = New System.Drawing.Point(6, 16)
        Me.ProcessLayout.Name = "ProcessLayout"
        Me.ProcessLayout.RowCount = 4
        Me.ProcessLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.ProcessLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.ProcessLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ProcessLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.ProcessLayout.Size = New System.Drawing.Size(254, 455)
        Me.ProcessLayout.TabIndex = 10
        '
        'SelectLayout
        '
        Me.SelectLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.SelectLayout.ColumnCount = 2
        Me.SelectLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.SelectLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.SelectLayout.Controls.Add(Me.SelAll, 0, 0)
        Me.SelectLayout.Controls.Add(Me.ClrAll, 1, 0)
        Me.SelectLayout.Location = New System.Drawing.Point(3, 420)
        Me.SelectLayout.Name = "SelectLayout"
        Me.SelectLayout.RowCount = 1
        Me.SelectLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.SelectLayout.Size = New System.Drawing.Size(248, 32)
        Me.SelectLayout.TabIndex = 9
        '
        'SelAll
        '
        Me.SelAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SelAll.Location = New System.Drawing.Point(3, 3)
        Me.SelAll.Name = "SelAll"
        Me.SelAll.Size = New System.Drawing.Size(118, 26)
        Me.SelAll.TabIndex = 5
        Me.SelAll.Text = "Select All"
        Me.SelAll.UseVisualStyleBackColor = True
        '
        'ClrAll
        '
        Me.ClrAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClrAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ClrAll.Location = New System.Drawing.Point(127, 3)
        Me.ClrAll.Name = "ClrAll"
        Me.ClrAll.Size = New System.Drawing.Size(118, 26)
        Me.ClrAll.TabIndex = 2
        Me.ClrAll.Text = "Clear All"
        Me.ClrAll.UseVisualStyleBackColor = True
        '
        'AppLst
        '
        Me.AppLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AppLst.Enabled = False
        Me.AppLst.Location = New System.Drawing.Point(3, 47)
        Me.AppLst.Name = "AppLst"
        Me.AppLst.Size = New System.Drawing.Size(248, 364)
        Me.AppLst.Sorted = True
        Me.AppLst.TabIndex = 6
        '
        'PrcSel
        '
        Me.PrcSel.AutoSize = True
        Me.PrcSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrcSel.Location = New System.Drawing.Point(3, 25)
        Me.PrcSel.Name = "PrcSel"
        Me.PrcSel.Size = New System.Drawing.Size(73, 16)
        Me.PrcSel.TabIndex = 8
        Me.PrcSel.Text = "Selected"
        Me.PrcSel.UseVisualStyleBackColor = True
        '
        'PrcAll
        '
        Me.PrcAll.AutoSize = True
        Me.PrcAll.Checked = True
        Me.PrcAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrcAll.Location = New System.Drawing.Point(3, 3)
        Me.PrcAll.Name = "PrcAll"
        Me.PrcAll.Size = New System.Drawing.Size(42, 16)
        Me.PrcAll.TabIndex = 7
        Me.PrcAll.TabStop = True
        Me.PrcAll.Text = "All"
        Me.PrcAll.UseVisualStyleBackColor = True
        '
        'ButtonLayout
        '
        Me.ButtonLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.ButtonLayout.ColumnCount = 3
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.Controls.Add(Me.Accept, 0, 0)
        Me.ButtonLayout.Controls.Add(Me.Cancel, 1, 0)
        Me.ButtonLayout.Controls.Add(Me.Help, 2, 0)
        Me.ButtonLayout.Location = New System.Drawing.Point(4, 483)
        Me.ButtonLayout.Name = "ButtonLayout"
        Me.ButtonLayout.RowCount = 1
        Me.ButtonLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ButtonLayout.Size = New System.Drawing.Size(264, 32)
        Me.ButtonLayout.TabIndex = 24
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(82, 26)
        Me.Accept.TabIndex = 14
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(91, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(82, 26)
        Me.Cancel.TabIndex = 15
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Help
        '
        Me.Help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Help.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Help.Location = New System.Drawing.Point(179, 3)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(82, 26)
        Me.Help.TabIndex = 17
        Me.Help.Text = "Help"
        Me.Help.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonLayout, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.LstFrm, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(272, 518)
        Me.TableLayoutPanel1.TabIndex = 25
        '
        'AppIdDelete
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(278, 518)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(215, 400)
        Me.Name = "AppIdDelete"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac AppID Delete"
        Me.LstFrm.ResumeLayout(False)
        Me.ProcessLayout.ResumeLayout(False)
        Me.ProcessLayout.PerformLayout()
        Me.SelectLayout.ResumeLayout(False)
        Me.ButtonLayout.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents LstFrm As System.Windows.Forms.GroupBox
    Public WithEvents AppLst As System.Windows.Forms.CheckedListBox
    Friend WithEvents PrcSel As System.Windows.Forms.RadioButton
    Friend WithEvents PrcAll As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonLayout As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents Help As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ProcessLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SelectLayout As System.Windows.Forms.TableLayoutPanel
    Public WithEvents SelAll As System.Windows.Forms.Button
    Public WithEvents ClrAll As System.Windows.Forms.Button
End Class

Imports System

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisVueSetLayout
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.VueLst = New System.Windows.Forms.ListBox()
        Me.LyoLst = New System.Windows.Forms.ListBox()
        Me.ButtonLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Help = New System.Windows.Forms.Button()
        Me.VueFrm = New System.Windows.Forms.GroupBox()
        Me.LyoFrm = New System.Windows.Forms.GroupBox()
        Me.MainLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonLayout.SuspendLayout()
        Me.VueFrm.SuspendLayout()
        Me.LyoFrm.SuspendLayout()
        Me.MainLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'VueLst
        '
        Me.VueLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VueLst.FormattingEnabled = True
        Me.VueLst.Location = New System.Drawing.Point(6, 16)
        Me.VueLst.Name = "VueLst"
        Me.VueLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.VueLst.Size = New System.Drawing.Size(162, 290)
        Me.VueLst.Sorted = True
        Me.VueLst.TabIndex = 0
        '
        'LyoLst
        '
        Me.LyoLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LyoLst.FormattingEnabled = True
        Me.LyoLst.Location = New System.Drawing.Point(6, 16)
        Me.LyoLst.Name = "LyoLst"
        Me.LyoLst.Size = New System.Drawing.Size(162, 290)
        Me.LyoLst.Sorted = True
        Me.LyoLst.TabIndex = 1
        '
        'ButtonLayout
        '
        Me.ButtonLayout.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ButtonLayout.ColumnCount = 3
        Me.MainLayout.SetColumnSpan(Me.ButtonLayout, 2)
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.ButtonLayout.Controls.Add(Me.Accept, 0, 0)
        Me.ButtonLayout.Controls.Add(Me.Cancel, 1, 0)
        Me.ButtonLayout.Controls.Add(Me.Help, 2, 0)
        Me.ButtonLayout.Location = New System.Drawing.Point(50, 330)
        Me.ButtonLayout.Name = "ButtonLayout"
        Me.ButtonLayout.RowCount = 1
        Me.ButtonLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ButtonLayout.Size = New System.Drawing.Size(260, 32)
        Me.ButtonLayout.TabIndex = 38
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(80, 26)
        Me.Accept.TabIndex = 29
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(89, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(80, 26)
        Me.Cancel.TabIndex = 28
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Help
        '
        Me.Help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Help.Enabled = False
        Me.Help.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Help.Location = New System.Drawing.Point(175, 3)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(82, 26)
        Me.Help.TabIndex = 30
        Me.Help.Text = "Help"
        Me.Help.UseVisualStyleBackColor = True
        '
        'VueFrm
        '
        Me.VueFrm.Controls.Add(Me.VueLst)
        Me.VueFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VueFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.VueFrm.Location = New System.Drawing.Point(3, 3)
        Me.VueFrm.Name = "VueFrm"
        Me.VueFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.VueFrm.Size = New System.Drawing.Size(174, 321)
        Me.VueFrm.TabIndex = 39
        Me.VueFrm.TabStop = False
        Me.VueFrm.Text = "Views"
        '
        'LyoFrm
        '
        Me.LyoFrm.Controls.Add(Me.LyoLst)
        Me.LyoFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LyoFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LyoFrm.Location = New System.Drawing.Point(183, 3)
        Me.LyoFrm.Name = "LyoFrm"
        Me.LyoFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.LyoFrm.Size = New System.Drawing.Size(174, 321)
        Me.LyoFrm.TabIndex = 40
        Me.LyoFrm.TabStop = False
        Me.LyoFrm.Text = "Layouts"
        '
        'MainLayout
        '
        Me.MainLayout.ColumnCount = 2
        Me.MainLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.MainLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.MainLayout.Controls.Add(Me.ButtonLayout, 0, 1)
        Me.MainLayout.Controls.Add(Me.LyoFrm, 1, 0)
        Me.MainLayout.Controls.Add(Me.VueFrm, 0, 0)
        Me.MainLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainLayout.Location = New System.Drawing.Point(0, 0)
        Me.MainLayout.Name = "MainLayout"
        Me.MainLayout.RowCount = 2
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.MainLayout.Size = New System.Drawing.Size(360, 365)
        Me.MainLayout.TabIndex = 41
        '
        'DisVueSetLayout
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(360, 365)
        Me.Controls.Add(Me.MainLayout)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DisVueSetLayout"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac View Set Layout"
        Me.ButtonLayout.ResumeLayout(False)
        Me.VueFrm.ResumeLayout(False)
        Me.LyoFrm.ResumeLayout(False)
        Me.MainLayout.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents VueLst As System.Windows.Forms.ListBox
    Friend WithEvents LyoLst As System.Windows.Forms.ListBox
    Friend WithEvents ButtonLayout As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents Help As System.Windows.Forms.Button
    Friend WithEvents MainLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LyoFrm As System.Windows.Forms.GroupBox
    Friend WithEvents VueFrm As System.Windows.Forms.GroupBox
End Class

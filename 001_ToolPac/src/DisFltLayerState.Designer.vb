<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisFltLayerState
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
    Me.StaLst = New System.Windows.Forms.ComboBox()
    Me.SuspendLayout()
    '
    'StaLst
    '
    Me.StaLst.Dock = System.Windows.Forms.DockStyle.Fill
    Me.StaLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.StaLst.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.StaLst.FormattingEnabled = True
    Me.StaLst.Location = New System.Drawing.Point(3, 3)
    Me.StaLst.MaxDropDownItems = 16
    Me.StaLst.Name = "StaLst"
    Me.StaLst.Size = New System.Drawing.Size(341, 21)
    Me.StaLst.Sorted = True
    Me.StaLst.TabIndex = 0
    '
    'DisFltLayerState
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.StaLst)
    Me.Margin = New System.Windows.Forms.Padding(2)
    Me.Name = "DisFltLayerState"
    Me.Padding = New System.Windows.Forms.Padding(3)
    Me.Size = New System.Drawing.Size(347, 27)
    Me.ResumeLayout(False)

  End Sub

  Friend WithEvents StaLst As ComboBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisFltPickList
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
        Me.LstBox = New System.Windows.Forms.ListBox()
        Me.OptPop = New System.Windows.Forms.ComboBox()
        Me.RefBtn = New System.Windows.Forms.Button()
        Me.ChkBox = New System.Windows.Forms.CheckedListBox()
        Me.ShaPan = New System.Windows.Forms.Panel()
        Me.ShaPan.SuspendLayout()
        Me.SuspendLayout()
        '
        'LstBox
        '
        Me.LstBox.Location = New System.Drawing.Point(8, 17)
        Me.LstBox.Name = "LstBox"
        Me.LstBox.Size = New System.Drawing.Size(93, 147)
        Me.LstBox.Sorted = True
        Me.LstBox.TabIndex = 4
        '
        'OptPop
        '
        Me.OptPop.Dock = System.Windows.Forms.DockStyle.Top
        Me.OptPop.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OptPop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OptPop.Location = New System.Drawing.Point(2, 2)
        Me.OptPop.Name = "OptPop"
        Me.OptPop.Size = New System.Drawing.Size(118, 21)
        Me.OptPop.TabIndex = 5
        '
        'RefBtn
        '
        Me.RefBtn.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RefBtn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RefBtn.Location = New System.Drawing.Point(2, 338)
        Me.RefBtn.Name = "RefBtn"
        Me.RefBtn.Size = New System.Drawing.Size(118, 24)
        Me.RefBtn.TabIndex = 7
        Me.RefBtn.Text = "Refresh"
        Me.RefBtn.UseVisualStyleBackColor = True
        '
        'ChkBox
        '
        Me.ChkBox.FormattingEnabled = True
        Me.ChkBox.Location = New System.Drawing.Point(8, 170)
        Me.ChkBox.Name = "ChkBox"
        Me.ChkBox.Size = New System.Drawing.Size(93, 124)
        Me.ChkBox.Sorted = True
        Me.ChkBox.TabIndex = 8
        '
        'ShaPan
        '
        Me.ShaPan.Controls.Add(Me.LstBox)
        Me.ShaPan.Controls.Add(Me.ChkBox)
        Me.ShaPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShaPan.Location = New System.Drawing.Point(2, 23)
        Me.ShaPan.Name = "ShaPan"
        Me.ShaPan.Size = New System.Drawing.Size(118, 315)
        Me.ShaPan.TabIndex = 9
        '
        'DisFltPickList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ShaPan)
        Me.Controls.Add(Me.OptPop)
        Me.Controls.Add(Me.RefBtn)
        Me.Name = "DisFltPickList"
        Me.Padding = New System.Windows.Forms.Padding(2)
        Me.Size = New System.Drawing.Size(122, 364)
        Me.ShaPan.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents LstBox As System.Windows.Forms.ListBox
    Public WithEvents OptPop As System.Windows.Forms.ComboBox
    Public WithEvents RefBtn As System.Windows.Forms.Button
    Friend WithEvents ChkBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents ShaPan As System.Windows.Forms.Panel
End Class

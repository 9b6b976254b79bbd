<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisFormatScreen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DisFormatScreen))
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.UcsIco = New System.Windows.Forms.CheckBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.NavBar = New System.Windows.Forms.CheckBox()
        Me.TopBar = New System.Windows.Forms.ToolStrip()
        Me.ChkAll = New System.Windows.Forms.ToolStripButton()
        Me.ChkNon = New System.Windows.Forms.ToolStripButton()
        Me.ChkCur = New System.Windows.Forms.ToolStripButton()
        Me.NavCub = New System.Windows.Forms.CheckBox()
        Me.VptCon = New System.Windows.Forms.CheckBox()
        Me.RibBar = New System.Windows.Forms.CheckBox()
        Me.MnuBar = New System.Windows.Forms.CheckBox()
        Me.DynMod = New System.Windows.Forms.CheckBox()
        Me.BtnLyo.SuspendLayout()
        Me.TopBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(109, 1)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(1)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(53, 26)
        Me.ShoHlp.TabIndex = 5
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'UcsIco
        '
        Me.UcsIco.AutoSize = True
        Me.UcsIco.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UcsIco.Location = New System.Drawing.Point(12, 149)
        Me.UcsIco.Name = "UcsIco"
        Me.UcsIco.Size = New System.Drawing.Size(80, 18)
        Me.UcsIco.TabIndex = 1
        Me.UcsIco.Text = "UCSICON"
        Me.UcsIco.UseVisualStyleBackColor = True
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.ColumnCount = 1
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrmLyo.Location = New System.Drawing.Point(170, 146)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 5
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.Size = New System.Drawing.Size(0, 120)
        Me.PrmLyo.TabIndex = 0
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(1, 1)
        Me.Accept.Margin = New System.Windows.Forms.Padding(1)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(52, 26)
        Me.Accept.TabIndex = 3
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(3, 195)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(163, 28)
        Me.BtnLyo.TabIndex = 28
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(55, 1)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(1)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(52, 26)
        Me.Cancel.TabIndex = 4
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'NavBar
        '
        Me.NavBar.AutoSize = True
        Me.NavBar.Enabled = False
        Me.NavBar.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.NavBar.Location = New System.Drawing.Point(12, 59)
        Me.NavBar.Name = "NavBar"
        Me.NavBar.Size = New System.Drawing.Size(121, 18)
        Me.NavBar.TabIndex = 0
        Me.NavBar.Text = "NAVBARDISPLAY"
        Me.NavBar.UseVisualStyleBackColor = True
        '
        'TopBar
        '
        Me.TopBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TopBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChkAll, Me.ChkNon, Me.ChkCur})
        Me.TopBar.Location = New System.Drawing.Point(0, 0)
        Me.TopBar.Name = "TopBar"
        Me.TopBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TopBar.Size = New System.Drawing.Size(171, 25)
        Me.TopBar.TabIndex = 30
        Me.TopBar.Text = "ToolStrip1"
        '
        'ChkAll
        '
        Me.ChkAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ChkAll.Image = CType(resources.GetObject("ChkAll.Image"), System.Drawing.Image)
        Me.ChkAll.ImageTransparentColor = System.Drawing.Color.White
        Me.ChkAll.Name = "ChkAll"
        Me.ChkAll.Size = New System.Drawing.Size(23, 22)
        Me.ChkAll.Text = "Check All"
        '
        'ChkNon
        '
        Me.ChkNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ChkNon.Image = CType(resources.GetObject("ChkNon.Image"), System.Drawing.Image)
        Me.ChkNon.ImageTransparentColor = System.Drawing.Color.White
        Me.ChkNon.Name = "ChkNon"
        Me.ChkNon.Size = New System.Drawing.Size(23, 22)
        Me.ChkNon.Text = "Clear All"
        '
        'ChkCur
        '
        Me.ChkCur.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ChkCur.Image = CType(resources.GetObject("ChkCur.Image"), System.Drawing.Image)
        Me.ChkCur.ImageTransparentColor = System.Drawing.Color.White
        Me.ChkCur.Name = "ChkCur"
        Me.ChkCur.Size = New System.Drawing.Size(23, 22)
        Me.ChkCur.Text = "Check Current"
        '
        'NavCub
        '
        Me.NavCub.AutoSize = True
        Me.NavCub.Enabled = False
        Me.NavCub.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.NavCub.Location = New System.Drawing.Point(12, 82)
        Me.NavCub.Name = "NavCub"
        Me.NavCub.Size = New System.Drawing.Size(83, 18)
        Me.NavCub.TabIndex = 31
        Me.NavCub.Text = "NAVCUBE"
        Me.NavCub.UseVisualStyleBackColor = True
        '
        'VptCon
        '
        Me.VptCon.AutoSize = True
        Me.VptCon.Enabled = False
        Me.VptCon.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.VptCon.Location = New System.Drawing.Point(12, 172)
        Me.VptCon.Name = "VptCon"
        Me.VptCon.Size = New System.Drawing.Size(98, 18)
        Me.VptCon.TabIndex = 32
        Me.VptCon.Text = "VPCONTROL"
        Me.VptCon.UseVisualStyleBackColor = True
        '
        'RibBar
        '
        Me.RibBar.AutoSize = True
        Me.RibBar.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RibBar.Location = New System.Drawing.Point(12, 128)
        Me.RibBar.Name = "RibBar"
        Me.RibBar.Size = New System.Drawing.Size(73, 18)
        Me.RibBar.TabIndex = 33
        Me.RibBar.Text = "RIBBON"
        Me.RibBar.UseVisualStyleBackColor = True
        '
        'MnuBar
        '
        Me.MnuBar.AutoSize = True
        Me.MnuBar.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.MnuBar.Location = New System.Drawing.Point(12, 105)
        Me.MnuBar.Name = "MnuBar"
        Me.MnuBar.Size = New System.Drawing.Size(86, 18)
        Me.MnuBar.TabIndex = 34
        Me.MnuBar.Text = "MENUBAR"
        Me.MnuBar.UseVisualStyleBackColor = True
        '
        'DynMod
        '
        Me.DynMod.AutoSize = True
        Me.DynMod.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DynMod.Location = New System.Drawing.Point(12, 36)
        Me.DynMod.Name = "DynMod"
        Me.DynMod.Size = New System.Drawing.Size(87, 18)
        Me.DynMod.TabIndex = 35
        Me.DynMod.Text = "DYNMODE"
        Me.DynMod.UseVisualStyleBackColor = True
        '
        'DisFormatScreen
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(171, 228)
        Me.Controls.Add(Me.DynMod)
        Me.Controls.Add(Me.MnuBar)
        Me.Controls.Add(Me.RibBar)
        Me.Controls.Add(Me.VptCon)
        Me.Controls.Add(Me.NavCub)
        Me.Controls.Add(Me.UcsIco)
        Me.Controls.Add(Me.PrmLyo)
        Me.Controls.Add(Me.NavBar)
        Me.Controls.Add(Me.TopBar)
        Me.Controls.Add(Me.BtnLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DisFormatScreen"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Format Screen"
        Me.BtnLyo.ResumeLayout(False)
        Me.TopBar.ResumeLayout(False)
        Me.TopBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ShoHlp As Button
    Friend WithEvents UcsIco As CheckBox
    Friend WithEvents PrmLyo As TableLayoutPanel
    Friend WithEvents Accept As Button
    Friend WithEvents BtnLyo As TableLayoutPanel
    Friend WithEvents Cancel As Button
    Friend WithEvents NavBar As CheckBox
    Friend WithEvents TopBar As ToolStrip
    Friend WithEvents ChkAll As ToolStripButton
    Friend WithEvents ChkNon As ToolStripButton
    Friend WithEvents ChkCur As ToolStripButton
    Friend WithEvents NavCub As CheckBox
    Friend WithEvents VptCon As CheckBox
    Friend WithEvents RibBar As CheckBox
    Friend WithEvents MnuBar As CheckBox
    Friend WithEvents DynMod As CheckBox
End Class

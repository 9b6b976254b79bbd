<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DwgRename
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SrcFrm = New System.Windows.Forms.GroupBox()
        Me.SrcLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.OptPrp = New System.Windows.Forms.RadioButton()
        Me.PrpTxt = New System.Windows.Forms.TextBox()
        Me.PrpIns = New System.Windows.Forms.Button()
        Me.OptBlk = New System.Windows.Forms.RadioButton()
        Me.BlkLst = New System.Windows.Forms.ComboBox()
        Me.AttLst = New System.Windows.Forms.ComboBox()
        Me.ScnDwg = New System.Windows.Forms.Button()
        Me.PrpLst = New System.Windows.Forms.ComboBox()
        Me.TarFrm = New System.Windows.Forms.GroupBox()
        Me.TarLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TarRen = New System.Windows.Forms.RadioButton()
        Me.TarCpy = New System.Windows.Forms.RadioButton()
        Me.FolSel = New System.Windows.Forms.Button()
        Me.FolNam = New System.Windows.Forms.TextBox()
        Me.DwgLst = New ToolPac.CtlDwgProc()
        Me.BtnLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SrcFrm.SuspendLayout()
        Me.SrcLyo.SuspendLayout()
        Me.TarFrm.SuspendLayout()
        Me.TarLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(115, 422)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(232, 32)
        Me.BtnLyo.TabIndex = 34
        '
        'Accept
        '
        Me.Accept.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.BackColor = System.Drawing.SystemColors.Control
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(71, 26)
        Me.Accept.TabIndex = 3
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(80, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(71, 26)
        Me.Cancel.TabIndex = 4
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(157, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(72, 26)
        Me.ShoHlp.TabIndex = 5
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.Controls.Add(Me.DwgLst, 0, 0)
        Me.FrmLyo.Controls.Add(Me.SrcFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.TarFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 3)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(463, 457)
        Me.FrmLyo.TabIndex = 36
        '
        'SrcFrm
        '
        Me.SrcFrm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SrcFrm.Controls.Add(Me.SrcLyo)
        Me.SrcFrm.Location = New System.Drawing.Point(3, 203)
        Me.SrcFrm.Name = "SrcFrm"
        Me.SrcFrm.Size = New System.Drawing.Size(457, 115)
        Me.SrcFrm.TabIndex = 1
        Me.SrcFrm.TabStop = False
        Me.SrcFrm.Text = "Source Information"
        '
        'SrcLyo
        '
        Me.SrcLyo.AutoSize = True
        Me.SrcLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SrcLyo.ColumnCount = 5
        Me.SrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.SrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.SrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.SrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SrcLyo.Controls.Add(Me.OptPrp, 0, 2)
        Me.SrcLyo.Controls.Add(Me.PrpTxt, 1, 3)
        Me.SrcLyo.Controls.Add(Me.PrpIns, 3, 3)
        Me.SrcLyo.Controls.Add(Me.OptBlk, 0, 0)
        Me.SrcLyo.Controls.Add(Me.BlkLst, 1, 1)
        Me.SrcLyo.Controls.Add(Me.AttLst, 2, 1)
        Me.SrcLyo.Controls.Add(Me.ScnDwg, 4, 1)
        Me.SrcLyo.Controls.Add(Me.PrpLst, 4, 3)
        Me.SrcLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcLyo.Location = New System.Drawing.Point(3, 16)
        Me.SrcLyo.Name = "SrcLyo"
        Me.SrcLyo.RowCount = 4
        Me.SrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SrcLyo.Size = New System.Drawing.Size(451, 96)
        Me.SrcLyo.TabIndex = 0
        '
        'OptPrp
        '
        Me.OptPrp.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.OptPrp.AutoSize = True
        Me.SrcLyo.SetColumnSpan(Me.OptPrp, 2)
        Me.OptPrp.Location = New System.Drawing.Point(3, 50)
        Me.OptPrp.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.OptPrp.Name = "OptPrp"
        Me.OptPrp.Size = New System.Drawing.Size(97, 17)
        Me.OptPrp.TabIndex = 4
        Me.OptPrp.TabStop = True
        Me.OptPrp.Text = "Dwg Properties"
        Me.OptPrp.UseVisualStyleBackColor = True
        '
        'PrpTxt
        '
        Me.PrpTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SrcLyo.SetColumnSpan(Me.PrpTxt, 2)
        Me.PrpTxt.Location = New System.Drawing.Point(23, 72)
        Me.PrpTxt.Name = "PrpTxt"
        Me.PrpTxt.Size = New System.Drawing.Size(312, 20)
        Me.PrpTxt.TabIndex = 5
        '
        'PrpIns
        '
        Me.PrpIns.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PrpIns.Location = New System.Drawing.Point(341, 72)
        Me.PrpIns.Name = "PrpIns"
        Me.PrpIns.Size = New System.Drawing.Size(21, 21)
        Me.PrpIns.TabIndex = 99
        Me.PrpIns.TabStop = False
        Me.PrpIns.Text = "<"
        Me.PrpIns.UseVisualStyleBackColor = True
        '
        'OptBlk
        '
        Me.OptBlk.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.OptBlk.AutoSize = True
        Me.SrcLyo.SetColumnSpan(Me.OptBlk, 2)
        Me.OptBlk.Location = New System.Drawing.Point(3, 2)
        Me.OptBlk.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.OptBlk.Name = "OptBlk"
        Me.OptBlk.Size = New System.Drawing.Size(102, 17)
        Me.OptBlk.TabIndex = 0
        Me.OptBlk.TabStop = True
        Me.OptBlk.Text = "Block / Attribute"
        Me.OptBlk.UseVisualStyleBackColor = True
        '
        'BlkLst
        '
        Me.BlkLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BlkLst.FormattingEnabled = True
        Me.BlkLst.Items.AddRange(New Object() {"Author", "Comments", "HyperlinkBase", "Keywords", "LastSavedBy", "Revision", "Subject", "Title"})
        Me.BlkLst.Location = New System.Drawing.Point(23, 24)
        Me.BlkLst.Name = "BlkLst"
        Me.BlkLst.Size = New System.Drawing.Size(153, 21)
        Me.BlkLst.TabIndex = 1
        '
        'AttLst
        '
        Me.AttLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AttLst.FormattingEnabled = True
        Me.AttLst.Items.AddRange(New Object() {"Author", "Comments", "HyperlinkBase", "Keywords", "LastSavedBy", "Revision", "Subject", "Title"})
        Me.AttLst.Location = New System.Drawing.Point(182, 24)
        Me.AttLst.Name = "AttLst"
        Me.AttLst.Size = New System.Drawing.Size(153, 21)
        Me.AttLst.TabIndex = 2
        '
        'ScnDwg
        '
        Me.ScnDwg.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ScnDwg.Location = New System.Drawing.Point(368, 24)
        Me.ScnDwg.Name = "ScnDwg"
        Me.ScnDwg.Size = New System.Drawing.Size(80, 21)
        Me.ScnDwg.TabIndex = 3
        Me.ScnDwg.Text = "Scan Dwgs"
        Me.ScnDwg.UseVisualStyleBackColor = True
        '
        'PrpLst
        '
        Me.PrpLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrpLst.FormattingEnabled = True
        Me.PrpLst.Items.AddRange(New Object() {"[Author]", "[Comments]", "[HyperlinkBase]", "[Keywords]", "[LastSavedBy]", "[Revision]", "[Subject]", "[Title]"})
        Me.PrpLst.Location = New System.Drawing.Point(368, 72)
        Me.PrpLst.Name = "PrpLst"
        Me.PrpLst.Size = New System.Drawing.Size(80, 21)
        Me.PrpLst.TabIndex = 6
        '
        'TarFrm
        '
        Me.TarFrm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarFrm.Controls.Add(Me.TarLyo)
        Me.TarFrm.Location = New System.Drawing.Point(3, 324)
        Me.TarFrm.Name = "TarFrm"
        Me.TarFrm.Size = New System.Drawing.Size(457, 92)
        Me.TarFrm.TabIndex = 2
        Me.TarFrm.TabStop = False
        Me.TarFrm.Text = "Target Information"
        '
        'TarLyo
        '
        Me.TarLyo.AutoSize = True
        Me.TarLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TarLyo.ColumnCount = 4
        Me.TarLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TarLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TarLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TarLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TarLyo.Controls.Add(Me.TarRen, 0, 0)
        Me.TarLyo.Controls.Add(Me.TarCpy, 0, 1)
        Me.TarLyo.Controls.Add(Me.FolSel, 2, 2)
        Me.TarLyo.Controls.Add(Me.FolNam, 1, 2)
        Me.TarLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TarLyo.Location = New System.Drawing.Point(3, 16)
        Me.TarLyo.Name = "TarLyo"
        Me.TarLyo.RowCount = 3
        Me.TarLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TarLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TarLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TarLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TarLyo.Size = New System.Drawing.Size(451, 73)
        Me.TarLyo.TabIndex = 0
        '
        'TarRen
        '
        Me.TarRen.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TarRen.AutoSize = True
        Me.TarLyo.SetColumnSpan(Me.TarRen, 2)
        Me.TarRen.Location = New System.Drawing.Point(3, 3)
        Me.TarRen.Name = "TarRen"
        Me.TarRen.Size = New System.Drawing.Size(146, 17)
        Me.TarRen.TabIndex = 0
        Me.TarRen.TabStop = True
        Me.TarRen.Text = "Rename in Original Folder"
        Me.TarRen.UseVisualStyleBackColor = True
        '
        'TarCpy
        '
        Me.TarCpy.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TarCpy.AutoSize = True
        Me.TarLyo.SetColumnSpan(Me.TarCpy, 2)
        Me.TarCpy.Location = New System.Drawing.Point(3, 26)
        Me.TarCpy.Name = "TarCpy"
        Me.TarCpy.Size = New System.Drawing.Size(150, 17)
        Me.TarCpy.TabIndex = 1
        Me.TarCpy.TabStop = True
        Me.TarCpy.Text = "Copy to Designated Folder"
        Me.TarCpy.UseVisualStyleBackColor = True
        '
        'FolSel
        '
        Me.FolSel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.FolSel.Location = New System.Drawing.Point(427, 49)
        Me.FolSel.Name = "FolSel"
        Me.FolSel.Size = New System.Drawing.Size(21, 21)
        Me.FolSel.TabIndex = 3
        Me.FolSel.Text = "..."
        Me.FolSel.UseVisualStyleBackColor = True
        '
        'FolNam
        '
        Me.FolNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolNam.Location = New System.Drawing.Point(23, 49)
        Me.FolNam.Name = "FolNam"
        Me.FolNam.Size = New System.Drawing.Size(398, 20)
        Me.FolNam.TabIndex = 2
        '
        'DwgLst
        '
        Me.DwgLst.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DwgLst.Location = New System.Drawing.Point(3, 3)
        Me.DwgLst.Name = "DwgLst"
        Me.DwgLst.Size = New System.Drawing.Size(457, 194)
        Me.DwgLst.TabIndex = 0
        '
        'DwgRename
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(463, 457)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DwgRename"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Drawing Rename"
        Me.BtnLyo.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.SrcFrm.ResumeLayout(False)
        Me.SrcFrm.PerformLayout()
        Me.SrcLyo.ResumeLayout(False)
        Me.SrcLyo.PerformLayout()
        Me.TarFrm.ResumeLayout(False)
        Me.TarFrm.PerformLayout()
        Me.TarLyo.ResumeLayout(False)
        Me.TarLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnLyo As TableLayoutPanel
    Public WithEvents Accept As Button
    Public WithEvents Cancel As Button
    Public WithEvents ShoHlp As Button
    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents DwgLst As CtlDwgProc
    Friend WithEvents OptPrp As RadioButton
    Friend WithEvents SrcFrm As GroupBox
    Friend WithEvents SrcLyo As TableLayoutPanel
    Friend WithEvents PrpTxt As TextBox
    Friend WithEvents PrpIns As Button
    Friend WithEvents OptBlk As RadioButton
    Friend WithEvents BlkLst As ComboBox
    Friend WithEvents AttLst As ComboBox
    Friend WithEvents TarFrm As GroupBox
    Friend WithEvents TarLyo As TableLayoutPanel
    Friend WithEvents TarRen As RadioButton
    Friend WithEvents FolSel As Button
    Friend WithEvents TarCpy As RadioButton
    Friend WithEvents ScnDwg As Button
    Friend WithEvents PrpLst As ComboBox
    Friend WithEvents FolNam As TextBox
End Class

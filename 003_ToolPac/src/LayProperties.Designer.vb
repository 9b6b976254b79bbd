<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LayProperties
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.PrpLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LayDes = New System.Windows.Forms.TextBox()
        Me.ColSwt = New System.Windows.Forms.Label()
        Me.LayCol = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LayNam = New System.Windows.Forms.TextBox()
        Me.LayLtp = New System.Windows.Forms.ComboBox()
        Me.LayLwt = New System.Windows.Forms.ComboBox()
        Me.ColSel = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LayTrn = New System.Windows.Forms.ComboBox()
        Me.LayOff = New System.Windows.Forms.CheckBox()
        Me.LayFrz = New System.Windows.Forms.CheckBox()
        Me.LayLok = New System.Windows.Forms.CheckBox()
        Me.LayPlt = New System.Windows.Forms.CheckBox()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrpFrm = New System.Windows.Forms.GroupBox()
        Me.PrpLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.PrpFrm.SuspendLayout()
        Me.SuspendLayout()
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(3, 2)
        Me.Accept.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(82, 26)
        Me.Accept.TabIndex = 1
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(91, 2)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(82, 26)
        Me.Cancel.TabIndex = 2
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(179, 2)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(82, 26)
        Me.ShoHlp.TabIndex = 3
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'PrpLyo
        '
        Me.PrpLyo.ColumnCount = 5
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrpLyo.Controls.Add(Me.LayDes, 1, 5)
        Me.PrpLyo.Controls.Add(Me.ColSwt, 3, 1)
        Me.PrpLyo.Controls.Add(Me.LayCol, 1, 1)
        Me.PrpLyo.Controls.Add(Me.Label1, 0, 0)
        Me.PrpLyo.Controls.Add(Me.Label2, 0, 1)
        Me.PrpLyo.Controls.Add(Me.Label3, 0, 2)
        Me.PrpLyo.Controls.Add(Me.Label4, 0, 3)
        Me.PrpLyo.Controls.Add(Me.LayNam, 1, 0)
        Me.PrpLyo.Controls.Add(Me.LayLtp, 1, 2)
        Me.PrpLyo.Controls.Add(Me.LayLwt, 1, 3)
        Me.PrpLyo.Controls.Add(Me.ColSel, 4, 1)
        Me.PrpLyo.Controls.Add(Me.Label6, 0, 4)
        Me.PrpLyo.Controls.Add(Me.Label7, 0, 5)
        Me.PrpLyo.Controls.Add(Me.LayTrn, 1, 4)
        Me.PrpLyo.Controls.Add(Me.LayOff, 1, 6)
        Me.PrpLyo.Controls.Add(Me.LayFrz, 1, 7)
        Me.PrpLyo.Controls.Add(Me.LayLok, 2, 6)
        Me.PrpLyo.Controls.Add(Me.LayPlt, 2, 7)
        Me.PrpLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrpLyo.Name = "PrpLyo"
        Me.PrpLyo.RowCount = 8
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrpLyo.Size = New System.Drawing.Size(380, 234)
        Me.PrpLyo.TabIndex = 99
        '
        'LayDes
        '
        Me.PrpLyo.SetColumnSpan(Me.LayDes, 4)
        Me.LayDes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayDes.Location = New System.Drawing.Point(84, 137)
        Me.LayDes.Multiline = True
        Me.LayDes.Name = "LayDes"
        Me.LayDes.Size = New System.Drawing.Size(293, 46)
        Me.LayDes.TabIndex = 6
        '
        'ColSwt
        '
        Me.ColSwt.AutoSize = True
        Me.ColSwt.BackColor = System.Drawing.Color.Black
        Me.ColSwt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ColSwt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ColSwt.Location = New System.Drawing.Point(284, 29)
        Me.ColSwt.Margin = New System.Windows.Forms.Padding(3)
        Me.ColSwt.Name = "ColSwt"
        Me.ColSwt.Size = New System.Drawing.Size(20, 21)
        Me.ColSwt.TabIndex = 99
        '
        'LayCol
        '
        Me.LayCol.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrpLyo.SetColumnSpan(Me.LayCol, 2)
        Me.LayCol.Location = New System.Drawing.Point(84, 29)
        Me.LayCol.Name = "LayCol"
        Me.LayCol.Size = New System.Drawing.Size(194, 20)
        Me.LayCol.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(3, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 99
        Me.Label1.Text = "Name:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(3, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 13)
        Me.Label2.TabIndex = 99
        Me.Label2.Text = "Color:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(3, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 13)
        Me.Label3.TabIndex = 99
        Me.Label3.Text = "Linetype:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Location = New System.Drawing.Point(3, 87)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(75, 13)
        Me.Label4.TabIndex = 99
        Me.Label4.Text = "Lineweight:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LayNam
        '
        Me.LayNam.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrpLyo.SetColumnSpan(Me.LayNam, 4)
        Me.LayNam.Location = New System.Drawing.Point(84, 3)
        Me.LayNam.Name = "LayNam"
        Me.LayNam.Size = New System.Drawing.Size(293, 20)
        Me.LayNam.TabIndex = 0
        '
        'LayLtp
        '
        Me.LayLtp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrpLyo.SetColumnSpan(Me.LayLtp, 2)
        Me.LayLtp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LayLtp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LayLtp.FormattingEnabled = True
        Me.LayLtp.Location = New System.Drawing.Point(84, 56)
        Me.LayLtp.Name = "LayLtp"
        Me.LayLtp.Size = New System.Drawing.Size(194, 21)
        Me.LayLtp.Sorted = True
        Me.LayLtp.TabIndex = 3
        '
        'LayLwt
        '
        Me.LayLwt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrpLyo.SetColumnSpan(Me.LayLwt, 2)
        Me.LayLwt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LayLwt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LayLwt.FormattingEnabled = True
        Me.LayLwt.Location = New System.Drawing.Point(84, 83)
        Me.LayLwt.Name = "LayLwt"
        Me.LayLwt.Size = New System.Drawing.Size(194, 21)
        Me.LayLwt.TabIndex = 4
        '
        'ColSel
        '
        Me.ColSel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ColSel.Location = New System.Drawing.Point(310, 29)
        Me.ColSel.Name = "ColSel"
        Me.ColSel.Size = New System.Drawing.Size(66, 21)
        Me.ColSel.TabIndex = 2
        Me.ColSel.Text = "Select ..."
        Me.ColSel.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Location = New System.Drawing.Point(3, 114)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(75, 13)
        Me.Label6.TabIndex = 99
        Me.Label6.Text = "Transparency:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Location = New System.Drawing.Point(3, 137)
        Me.Label7.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(75, 49)
        Me.Label7.TabIndex = 40
        Me.Label7.Text = "Description:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LayTrn
        '
        Me.LayTrn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayTrn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LayTrn.FormattingEnabled = True
        Me.LayTrn.Items.AddRange(New Object() {"0", "10", "20", "30", "40", "50", "60", "70", "80", "90"})
        Me.LayTrn.Location = New System.Drawing.Point(84, 110)
        Me.LayTrn.Name = "LayTrn"
        Me.LayTrn.Size = New System.Drawing.Size(94, 21)
        Me.LayTrn.TabIndex = 5
        '
        'LayOff
        '
        Me.LayOff.AutoSize = True
        Me.LayOff.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LayOff.Location = New System.Drawing.Point(84, 189)
        Me.LayOff.Name = "LayOff"
        Me.LayOff.Size = New System.Drawing.Size(94, 18)
        Me.LayOff.TabIndex = 7
        Me.LayOff.Text = "Turn Layer Off"
        Me.LayOff.UseVisualStyleBackColor = True
        '
        'LayFrz
        '
        Me.LayFrz.AutoSize = True
        Me.LayFrz.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LayFrz.Location = New System.Drawing.Point(84, 213)
        Me.LayFrz.Name = "LayFrz"
        Me.LayFrz.Size = New System.Drawing.Size(93, 18)
        Me.LayFrz.TabIndex = 9
        Me.LayFrz.Text = "Freeze Layer"
        Me.LayFrz.UseVisualStyleBackColor = True
        '
        'LayLok
        '
        Me.LayLok.AutoSize = True
        Me.LayLok.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LayLok.Location = New System.Drawing.Point(184, 189)
        Me.LayLok.Name = "LayLok"
        Me.LayLok.Size = New System.Drawing.Size(85, 18)
        Me.LayLok.TabIndex = 8
        Me.LayLok.Text = "Lock Layer"
        Me.LayLok.UseVisualStyleBackColor = True
        '
        'LayPlt
        '
        Me.LayPlt.AutoSize = True
        Me.LayPlt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LayPlt.Location = New System.Drawing.Point(184, 213)
        Me.LayPlt.Name = "LayPlt"
        Me.LayPlt.Size = New System.Drawing.Size(79, 18)
        Me.LayPlt.TabIndex = 10
        Me.LayPlt.Text = "Plot Layer"
        Me.LayPlt.UseVisualStyleBackColor = True
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(64, 262)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(264, 30)
        Me.BtnLyo.TabIndex = 24
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.PrpFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(392, 295)
        Me.FrmLyo.TabIndex = 100
        '
        'PrpFrm
        '
        Me.PrpFrm.Controls.Add(Me.PrpLyo)
        Me.PrpFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrpFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrpFrm.Name = "PrpFrm"
        Me.PrpFrm.Size = New System.Drawing.Size(386, 253)
        Me.PrpFrm.TabIndex = 0
        Me.PrpFrm.TabStop = False
        Me.PrpFrm.Text = "Properties"
        '
        'LayProperties
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(398, 301)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(410, 335)
        Me.Name = "LayProperties"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Layer Properies"
        Me.PrpLyo.ResumeLayout(False)
        Me.PrpLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.PrpFrm.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents PrpLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ColSwt As System.Windows.Forms.Label
    Friend WithEvents LayCol As System.Windows.Forms.TextBox
    Friend WithEvents LayNam As System.Windows.Forms.TextBox
    Friend WithEvents LayOff As System.Windows.Forms.CheckBox
    Friend WithEvents LayLtp As System.Windows.Forms.ComboBox
    Friend WithEvents LayLwt As System.Windows.Forms.ComboBox
    Friend WithEvents ColSel As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LayDes As System.Windows.Forms.TextBox
    Friend WithEvents LayPlt As System.Windows.Forms.CheckBox
    Friend WithEvents LayLok As System.Windows.Forms.CheckBox
    Friend WithEvents LayFrz As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrpFrm As System.Windows.Forms.GroupBox
    Friend WithEvents LayTrn As System.Windows.Forms.ComboBox
End Class

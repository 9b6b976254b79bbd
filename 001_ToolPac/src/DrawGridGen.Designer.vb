<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DrawGridGen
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DrawGridGen))
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.CrdFrm = New System.Windows.Forms.GroupBox()
        Me.OptLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.CrdLim = New System.Windows.Forms.Button()
        Me.BtnImg = New System.Windows.Forms.ImageList(Me.components)
        Me.CrdExt = New System.Windows.Forms.Button()
        Me.CrdPik = New System.Windows.Forms.Button()
        Me.CrdLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LblUre = New System.Windows.Forms.Label()
        Me.LowEas = New System.Windows.Forms.TextBox()
        Me.LblLle = New System.Windows.Forms.Label()
        Me.LblLln = New System.Windows.Forms.Label()
        Me.LblLlc = New System.Windows.Forms.Label()
        Me.LblUrc = New System.Windows.Forms.Label()
        Me.LblUrn = New System.Windows.Forms.Label()
        Me.LowNor = New System.Windows.Forms.TextBox()
        Me.HghNor = New System.Windows.Forms.TextBox()
        Me.HghEas = New System.Windows.Forms.TextBox()
        Me.LabFrm = New System.Windows.Forms.GroupBox()
        Me.LblLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LabRgt = New System.Windows.Forms.CheckBox()
        Me.LabLft = New System.Windows.Forms.CheckBox()
        Me.LabBot = New System.Windows.Forms.CheckBox()
        Me.LabTop = New System.Windows.Forms.CheckBox()
        Me.TicFrm = New System.Windows.Forms.GroupBox()
        Me.TicLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TicRgt = New System.Windows.Forms.CheckBox()
        Me.TicTop = New System.Windows.Forms.CheckBox()
        Me.TicBot = New System.Windows.Forms.CheckBox()
        Me.TicLft = New System.Windows.Forms.CheckBox()
        Me.HorFrm = New System.Windows.Forms.GroupBox()
        Me.HorLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LblHai = New System.Windows.Forms.Label()
        Me.HorInt = New System.Windows.Forms.TextBox()
        Me.HorDrw = New System.Windows.Forms.CheckBox()
        Me.LblHap = New System.Windows.Forms.Label()
        Me.HorPre = New System.Windows.Forms.TextBox()
        Me.LblHas = New System.Windows.Forms.Label()
        Me.HorSuf = New System.Windows.Forms.TextBox()
        Me.VerFrm = New System.Windows.Forms.GroupBox()
        Me.VerLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LblVai = New System.Windows.Forms.Label()
        Me.VerInt = New System.Windows.Forms.TextBox()
        Me.VerDrw = New System.Windows.Forms.CheckBox()
        Me.LblVap = New System.Windows.Forms.Label()
        Me.VerPre = New System.Windows.Forms.TextBox()
        Me.LblVas = New System.Windows.Forms.Label()
        Me.VerSuf = New System.Windows.Forms.TextBox()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LblSiz = New System.Windows.Forms.Label()
        Me.TxtSiz = New System.Windows.Forms.TextBox()
        Me.LblPre = New System.Windows.Forms.Label()
        Me.NumDec = New System.Windows.Forms.ComboBox()
        Me.UseCom = New System.Windows.Forms.CheckBox()
        Me.LblTic = New System.Windows.Forms.Label()
        Me.TicSiz = New System.Windows.Forms.TextBox()
        Me.IntLin = New System.Windows.Forms.RadioButton()
        Me.IntTic = New System.Windows.Forms.RadioButton()
        Me.LblInt = New System.Windows.Forms.Label()
        Me.LblLay = New System.Windows.Forms.Label()
        Me.UseLay = New System.Windows.Forms.ComboBox()
        Me.LblSty = New System.Windows.Forms.Label()
        Me.UseSty = New System.Windows.Forms.ComboBox()
        Me.VerDec = New System.Windows.Forms.ComboBox()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.CrdFrm.SuspendLayout()
        Me.OptLyo.SuspendLayout()
        Me.CrdLyo.SuspendLayout()
        Me.LabFrm.SuspendLayout()
        Me.LblLyo.SuspendLayout()
        Me.TicFrm.SuspendLayout()
        Me.TicLyo.SuspendLayout()
        Me.HorFrm.SuspendLayout()
        Me.HorLyo.SuspendLayout()
        Me.VerFrm.SuspendLayout()
        Me.VerLyo.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Accept
        '
        Me.Accept.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Accept.Location = New System.Drawing.Point(97, 352)
        Me.Accept.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(90, 26)
        Me.Accept.TabIndex = 0
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(193, 352)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(90, 26)
        Me.Cancel.TabIndex = 1
        Me.Cancel.Text = "Cancel"
        '
        'CrdFrm
        '
        Me.CrdFrm.Controls.Add(Me.OptLyo)
        Me.CrdFrm.Controls.Add(Me.CrdLyo)
        Me.CrdFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CrdFrm.Location = New System.Drawing.Point(6, 6)
        Me.CrdFrm.Name = "CrdFrm"
        Me.CrdFrm.Size = New System.Drawing.Size(379, 115)
        Me.CrdFrm.TabIndex = 1
        Me.CrdFrm.TabStop = False
        Me.CrdFrm.Text = "Coordinates"
        '
        'OptLyo
        '
        Me.OptLyo.ColumnCount = 3
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.OptLyo.Controls.Add(Me.CrdLim, 2, 0)
        Me.OptLyo.Controls.Add(Me.CrdExt, 1, 0)
        Me.OptLyo.Controls.Add(Me.CrdPik, 0, 0)
        Me.OptLyo.Location = New System.Drawing.Point(6, 17)
        Me.OptLyo.Name = "OptLyo"
        Me.OptLyo.RowCount = 1
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OptLyo.Size = New System.Drawing.Size(367, 31)
        Me.OptLyo.TabIndex = 8
        '
        'CrdLim
        '
        Me.CrdLim.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CrdLim.ImageIndex = 2
        Me.CrdLim.ImageList = Me.BtnImg
        Me.CrdLim.Location = New System.Drawing.Point(247, 3)
        Me.CrdLim.Name = "CrdLim"
        Me.CrdLim.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.CrdLim.Size = New System.Drawing.Size(117, 25)
        Me.CrdLim.TabIndex = 1
        Me.CrdLim.Text = " Limits"
        Me.CrdLim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CrdLim.UseVisualStyleBackColor = True
        '
        'BtnImg
        '
        Me.BtnImg.ImageStream = CType(resources.GetObject("BtnImg.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.BtnImg.TransparentColor = System.Drawing.Color.White
        Me.BtnImg.Images.SetKeyName(0, "pointersm4.bmp")
        Me.BtnImg.Images.SetKeyName(1, "pointersm3.bmp")
        Me.BtnImg.Images.SetKeyName(2, "select.bmp")
        '
        'CrdExt
        '
        Me.CrdExt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CrdExt.ImageIndex = 1
        Me.CrdExt.ImageList = Me.BtnImg
        Me.CrdExt.Location = New System.Drawing.Point(125, 3)
        Me.CrdExt.Name = "CrdExt"
        Me.CrdExt.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.CrdExt.Size = New System.Drawing.Size(116, 25)
        Me.CrdExt.TabIndex = 2
        Me.CrdExt.Text = " Extents"
        Me.CrdExt.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CrdExt.UseVisualStyleBackColor = True
        '
        'CrdPik
        '
        Me.CrdPik.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CrdPik.ImageIndex = 0
        Me.CrdPik.ImageList = Me.BtnImg
        Me.CrdPik.Location = New System.Drawing.Point(3, 3)
        Me.CrdPik.Name = "CrdPik"
        Me.CrdPik.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.CrdPik.Size = New System.Drawing.Size(116, 25)
        Me.CrdPik.TabIndex = 0
        Me.CrdPik.Text = " Pick"
        Me.CrdPik.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CrdPik.UseVisualStyleBackColor = True
        '
        'CrdLyo
        '
        Me.CrdLyo.ColumnCount = 5
        Me.CrdLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.CrdLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.CrdLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.CrdLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.CrdLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.CrdLyo.Controls.Add(Me.LblUre, 3, 1)
        Me.CrdLyo.Controls.Add(Me.LowEas, 4, 0)
        Me.CrdLyo.Controls.Add(Me.LblLle, 3, 0)
        Me.CrdLyo.Controls.Add(Me.LblLln, 1, 0)
        Me.CrdLyo.Controls.Add(Me.LblLlc, 0, 0)
        Me.CrdLyo.Controls.Add(Me.LblUrc, 0, 1)
        Me.CrdLyo.Controls.Add(Me.LblUrn, 1, 1)
        Me.CrdLyo.Controls.Add(Me.LowNor, 2, 0)
        Me.CrdLyo.Controls.Add(Me.HghNor, 2, 1)
        Me.CrdLyo.Controls.Add(Me.HghEas, 4, 1)
        Me.CrdLyo.Location = New System.Drawing.Point(6, 51)
        Me.CrdLyo.Name = "CrdLyo"
        Me.CrdLyo.RowCount = 2
        Me.CrdLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.CrdLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.CrdLyo.Size = New System.Drawing.Size(367, 54)
        Me.CrdLyo.TabIndex = 3
        '
        'LblUre
        '
        Me.LblUre.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblUre.AutoSize = True
        Me.LblUre.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblUre.Location = New System.Drawing.Point(228, 34)
        Me.LblUre.Name = "LblUre"
        Me.LblUre.Size = New System.Drawing.Size(17, 13)
        Me.LblUre.TabIndex = 9
        Me.LblUre.Text = "E:"
        Me.LblUre.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LowEas
        '
        Me.LowEas.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LowEas.Location = New System.Drawing.Point(251, 3)
        Me.LowEas.Name = "LowEas"
        Me.LowEas.Size = New System.Drawing.Size(113, 20)
        Me.LowEas.TabIndex = 6
        Me.LowEas.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LblLle
        '
        Me.LblLle.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblLle.AutoSize = True
        Me.LblLle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblLle.Location = New System.Drawing.Point(228, 7)
        Me.LblLle.Name = "LblLle"
        Me.LblLle.Size = New System.Drawing.Size(17, 13)
        Me.LblLle.TabIndex = 5
        Me.LblLle.Text = "E:"
        Me.LblLle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LblLln
        '
        Me.LblLln.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblLln.AutoSize = True
        Me.LblLln.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblLln.Location = New System.Drawing.Point(84, 7)
        Me.LblLln.Name = "LblLln"
        Me.LblLln.Size = New System.Drawing.Size(18, 13)
        Me.LblLln.TabIndex = 2
        Me.LblLln.Text = "N:"
        Me.LblLln.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LblLlc
        '
        Me.LblLlc.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblLlc.AutoSize = True
        Me.LblLlc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblLlc.Location = New System.Drawing.Point(20, 7)
        Me.LblLlc.Name = "LblLlc"
        Me.LblLlc.Size = New System.Drawing.Size(57, 13)
        Me.LblLlc.TabIndex = 0
        Me.LblLlc.Text = "Lower Left"
        Me.LblLlc.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LblUrc
        '
        Me.LblUrc.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblUrc.AutoSize = True
        Me.LblUrc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblUrc.Location = New System.Drawing.Point(13, 34)
        Me.LblUrc.Name = "LblUrc"
        Me.LblUrc.Size = New System.Drawing.Size(64, 13)
        Me.LblUrc.TabIndex = 1
        Me.LblUrc.Text = "Upper Right"
        Me.LblUrc.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LblUrn
        '
        Me.LblUrn.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblUrn.AutoSize = True
        Me.LblUrn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblUrn.Location = New System.Drawing.Point(84, 34)
        Me.LblUrn.Name = "LblUrn"
        Me.LblUrn.Size = New System.Drawing.Size(18, 13)
        Me.LblUrn.TabIndex = 3
        Me.LblUrn.Text = "N:"
        Me.LblUrn.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LowNor
        '
        Me.LowNor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LowNor.Location = New System.Drawing.Point(108, 3)
        Me.LowNor.Name = "LowNor"
        Me.LowNor.Size = New System.Drawing.Size(112, 20)
        Me.LowNor.TabIndex = 4
        Me.LowNor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'HghNor
        '
        Me.HghNor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HghNor.Location = New System.Drawing.Point(108, 30)
        Me.HghNor.Name = "HghNor"
        Me.HghNor.Size = New System.Drawing.Size(112, 20)
        Me.HghNor.TabIndex = 7
        Me.HghNor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'HghEas
        '
        Me.HghEas.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HghEas.Location = New System.Drawing.Point(251, 30)
        Me.HghEas.Name = "HghEas"
        Me.HghEas.Size = New System.Drawing.Size(113, 20)
        Me.HghEas.TabIndex = 8
        Me.HghEas.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabFrm
        '
        Me.LabFrm.Controls.Add(Me.LblLyo)
        Me.LabFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LabFrm.Location = New System.Drawing.Point(391, 6)
        Me.LabFrm.Name = "LabFrm"
        Me.LabFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.LabFrm.Size = New System.Drawing.Size(78, 115)
        Me.LabFrm.TabIndex = 2
        Me.LabFrm.TabStop = False
        Me.LabFrm.Text = "Labels"
        '
        'LblLyo
        '
        Me.LblLyo.ColumnCount = 1
        Me.LblLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.LblLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 24.66488!))
        Me.LblLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.20107!))
        Me.LblLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.LblLyo.Controls.Add(Me.LabRgt, 0, 3)
        Me.LblLyo.Controls.Add(Me.LabLft, 0, 2)
        Me.LblLyo.Controls.Add(Me.LabBot, 0, 1)
        Me.LblLyo.Controls.Add(Me.LabTop, 0, 0)
        Me.LblLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LblLyo.Location = New System.Drawing.Point(6, 19)
        Me.LblLyo.Name = "LblLyo"
        Me.LblLyo.RowCount = 4
        Me.LblLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.LblLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.LblLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.LblLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.LblLyo.Size = New System.Drawing.Size(66, 90)
        Me.LblLyo.TabIndex = 0
        '
        'LabRgt
        '
        Me.LabRgt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabRgt.Checked = True
        Me.LabRgt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LabRgt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LabRgt.Location = New System.Drawing.Point(3, 69)
        Me.LabRgt.Name = "LabRgt"
        Me.LabRgt.Size = New System.Drawing.Size(60, 18)
        Me.LabRgt.TabIndex = 3
        Me.LabRgt.Text = "Right"
        Me.LabRgt.UseVisualStyleBackColor = True
        '
        'LabLft
        '
        Me.LabLft.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabLft.Checked = True
        Me.LabLft.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LabLft.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LabLft.Location = New System.Drawing.Point(3, 47)
        Me.LabLft.Name = "LabLft"
        Me.LabLft.Size = New System.Drawing.Size(60, 16)
        Me.LabLft.TabIndex = 1
        Me.LabLft.Text = "Left"
        Me.LabLft.UseVisualStyleBackColor = True
        '
        'LabBot
        '
        Me.LabBot.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabBot.Checked = True
        Me.LabBot.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LabBot.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LabBot.Location = New System.Drawing.Point(3, 25)
        Me.LabBot.Name = "LabBot"
        Me.LabBot.Size = New System.Drawing.Size(60, 16)
        Me.LabBot.TabIndex = 0
        Me.LabBot.Text = "Bottom"
        Me.LabBot.UseVisualStyleBackColor = True
        '
        'LabTop
        '
        Me.LabTop.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabTop.Checked = True
        Me.LabTop.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LabTop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LabTop.Location = New System.Drawing.Point(3, 3)
        Me.LabTop.Name = "LabTop"
        Me.LabTop.Size = New System.Drawing.Size(60, 16)
        Me.LabTop.TabIndex = 2
        Me.LabTop.Text = "Top"
        Me.LabTop.UseVisualStyleBackColor = True
        '
        'TicFrm
        '
        Me.TicFrm.Controls.Add(Me.TicLyo)
        Me.TicFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TicFrm.Location = New System.Drawing.Point(391, 127)
        Me.TicFrm.Name = "TicFrm"
        Me.TicFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.TicFrm.Size = New System.Drawing.Size(78, 115)
        Me.TicFrm.TabIndex = 3
        Me.TicFrm.TabStop = False
        Me.TicFrm.Text = "Tic Marks"
        '
        'TicLyo
        '
        Me.TicLyo.ColumnCount = 1
        Me.TicLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TicLyo.Controls.Add(Me.TicRgt, 0, 3)
        Me.TicLyo.Controls.Add(Me.TicTop, 0, 0)
        Me.TicLyo.Controls.Add(Me.TicBot, 0, 1)
        Me.TicLyo.Controls.Add(Me.TicLft, 0, 2)
        Me.TicLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TicLyo.Location = New System.Drawing.Point(6, 19)
        Me.TicLyo.Name = "TicLyo"
        Me.TicLyo.RowCount = 4
        Me.TicLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TicLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TicLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TicLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TicLyo.Size = New System.Drawing.Size(66, 90)
        Me.TicLyo.TabIndex = 0
        '
        'TicRgt
        '
        Me.TicRgt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TicRgt.Checked = True
        Me.TicRgt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TicRgt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TicRgt.Location = New System.Drawing.Point(3, 69)
        Me.TicRgt.Name = "TicRgt"
        Me.TicRgt.Size = New System.Drawing.Size(60, 18)
        Me.TicRgt.TabIndex = 3
        Me.TicRgt.Text = "Right"
        Me.TicRgt.UseVisualStyleBackColor = True
        '
        'TicTop
        '
        Me.TicTop.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TicTop.Checked = True
        Me.TicTop.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TicTop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TicTop.Location = New System.Drawing.Point(3, 3)
        Me.TicTop.Name = "TicTop"
        Me.TicTop.Size = New System.Drawing.Size(60, 16)
        Me.TicTop.TabIndex = 2
        Me.TicTop.Text = "Top"
        Me.TicTop.UseVisualStyleBackColor = True
        '
        'TicBot
        '
        Me.TicBot.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TicBot.Checked = True
        Me.TicBot.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TicBot.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TicBot.Location = New System.Drawing.Point(3, 25)
        Me.TicBot.Name = "TicBot"
        Me.TicBot.Size = New System.Drawing.Size(60, 16)
        Me.TicBot.TabIndex = 0
        Me.TicBot.Text = "Bottom"
        Me.TicBot.UseVisualStyleBackColor = True
        '
        'TicLft
        '
        Me.TicLft.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TicLft.Checked = True
        Me.TicLft.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TicLft.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TicLft.Location = New System.Drawing.Point(3, 47)
        Me.TicLft.Name = "TicLft"
        Me.TicLft.Size = New System.Drawing.Size(60, 16)
        Me.TicLft.TabIndex = 1
        Me.TicLft.Text = "Left"
        Me.TicLft.UseVisualStyleBackColor = True
        '
        'HorFrm
        '
        Me.HorFrm.Controls.Add(Me.HorLyo)
        Me.HorFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HorFrm.Location = New System.Drawing.Point(6, 127)
        Me.HorFrm.Name = "HorFrm"
        Me.HorFrm.Padding = New System.Windows.Forms.Padding(3, 3, 6, 6)
        Me.HorFrm.Size = New System.Drawing.Size(186, 115)
        Me.HorFrm.TabIndex = 4
        Me.HorFrm.TabStop = False
        Me.HorFrm.Text = "Horizontal Axis"
        '
        'HorLyo
        '
        Me.HorLyo.ColumnCount = 2
        Me.HorLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.HorLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.HorLyo.Controls.Add(Me.LblHai, 0, 1)
        Me.HorLyo.Controls.Add(Me.HorInt, 1, 1)
        Me.HorLyo.Controls.Add(Me.HorDrw, 1, 0)
        Me.HorLyo.Controls.Add(Me.LblHap, 0, 2)
        Me.HorLyo.Controls.Add(Me.HorPre, 1, 2)
        Me.HorLyo.Controls.Add(Me.LblHas, 0, 3)
        Me.HorLyo.Controls.Add(Me.HorSuf, 1, 3)
        Me.HorLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HorLyo.Location = New System.Drawing.Point(3, 16)
        Me.HorLyo.Name = "HorLyo"
        Me.HorLyo.RowCount = 4
        Me.HorLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.HorLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.HorLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.HorLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.HorLyo.Size = New System.Drawing.Size(177, 93)
        Me.HorLyo.TabIndex = 0
        '
        'LblHai
        '
        Me.LblHai.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblHai.AutoSize = True
        Me.LblHai.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblHai.Location = New System.Drawing.Point(3, 28)
        Me.LblHai.Name = "LblHai"
        Me.LblHai.Size = New System.Drawing.Size(45, 13)
        Me.LblHai.TabIndex = 1
        Me.LblHai.Text = "Interval:"
        Me.LblHai.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'HorInt
        '
        Me.HorInt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HorInt.Location = New System.Drawing.Point(54, 26)
        Me.HorInt.Name = "HorInt"
        Me.HorInt.Size = New System.Drawing.Size(120, 20)
        Me.HorInt.TabIndex = 8
        Me.HorInt.Text = "100"
        '
        'HorDrw
        '
        Me.HorDrw.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HorDrw.Checked = True
        Me.HorDrw.CheckState = System.Windows.Forms.CheckState.Checked
        Me.HorDrw.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HorDrw.Location = New System.Drawing.Point(54, 3)
        Me.HorDrw.Name = "HorDrw"
        Me.HorDrw.Size = New System.Drawing.Size(120, 17)
        Me.HorDrw.TabIndex = 9
        Me.HorDrw.Text = "Draw"
        Me.HorDrw.UseVisualStyleBackColor = True
        '
        'LblHap
        '
        Me.LblHap.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblHap.AutoSize = True
        Me.LblHap.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblHap.Location = New System.Drawing.Point(12, 51)
        Me.LblHap.Name = "LblHap"
        Me.LblHap.Size = New System.Drawing.Size(36, 13)
        Me.LblHap.TabIndex = 10
        Me.LblHap.Text = "Prefix:"
        Me.LblHap.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'HorPre
        '
        Me.HorPre.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HorPre.Location = New System.Drawing.Point(54, 49)
        Me.HorPre.Name = "HorPre"
        Me.HorPre.Size = New System.Drawing.Size(120, 20)
        Me.HorPre.TabIndex = 11
        '
        'LblHas
        '
        Me.LblHas.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblHas.AutoSize = True
        Me.LblHas.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblHas.Location = New System.Drawing.Point(12, 74)
        Me.LblHas.Name = "LblHas"
        Me.LblHas.Size = New System.Drawing.Size(36, 13)
        Me.LblHas.TabIndex = 12
        Me.LblHas.Text = "Suffix:"
        Me.LblHas.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'HorSuf
        '
        Me.HorSuf.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HorSuf.Location = New System.Drawing.Point(54, 72)
        Me.HorSuf.Name = "HorSuf"
        Me.HorSuf.Size = New System.Drawing.Size(120, 20)
        Me.HorSuf.TabIndex = 13
        Me.HorSuf.Text = " E"
        '
        'VerFrm
        '
        Me.VerFrm.Controls.Add(Me.VerLyo)
        Me.VerFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.VerFrm.Location = New System.Drawing.Point(198, 127)
        Me.VerFrm.Name = "VerFrm"
        Me.VerFrm.Padding = New System.Windows.Forms.Padding(3, 3, 6, 6)
        Me.VerFrm.Size = New System.Drawing.Size(187, 115)
        Me.VerFrm.TabIndex = 5
        Me.VerFrm.TabStop = False
        Me.VerFrm.Text = "Vertical Axis"
        '
        'VerLyo
        '
        Me.VerLyo.ColumnCount = 2
        Me.VerLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.VerLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.VerLyo.Controls.Add(Me.LblVai, 0, 1)
        Me.VerLyo.Controls.Add(Me.VerInt, 1, 1)
        Me.VerLyo.Controls.Add(Me.VerDrw, 1, 0)
        Me.VerLyo.Controls.Add(Me.LblVap, 0, 2)
        Me.VerLyo.Controls.Add(Me.VerPre, 1, 2)
        Me.VerLyo.Controls.Add(Me.LblVas, 0, 3)
        Me.VerLyo.Controls.Add(Me.VerSuf, 1, 3)
        Me.VerLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VerLyo.Location = New System.Drawing.Point(3, 16)
        Me.VerLyo.Name = "VerLyo"
        Me.VerLyo.RowCount = 4
        Me.VerLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.VerLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.VerLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.VerLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.VerLyo.Size = New System.Drawing.Size(178, 93)
        Me.VerLyo.TabIndex = 0
        '
        'LblVai
        '
        Me.LblVai.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblVai.AutoSize = True
        Me.LblVai.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblVai.Location = New System.Drawing.Point(3, 28)
        Me.LblVai.Name = "LblVai"
        Me.LblVai.Size = New System.Drawing.Size(45, 13)
        Me.LblVai.TabIndex = 1
        Me.LblVai.Text = "Interval:"
        Me.LblVai.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'VerInt
        '
        Me.VerInt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VerInt.Location = New System.Drawing.Point(54, 26)
        Me.VerInt.Name = "VerInt"
        Me.VerInt.Size = New System.Drawing.Size(121, 20)
        Me.VerInt.TabIndex = 8
        Me.VerInt.Text = "100"
        '
        'VerDrw
        '
        Me.VerDrw.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VerDrw.Checked = True
        Me.VerDrw.CheckState = System.Windows.Forms.CheckState.Checked
        Me.VerDrw.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.VerDrw.Location = New System.Drawing.Point(54, 3)
        Me.VerDrw.Name = "VerDrw"
        Me.VerDrw.Size = New System.Drawing.Size(121, 17)
        Me.VerDrw.TabIndex = 9
        Me.VerDrw.Text = "Draw"
        Me.VerDrw.UseVisualStyleBackColor = True
        '
        'LblVap
        '
        Me.LblVap.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblVap.AutoSize = True
        Me.LblVap.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblVap.Location = New System.Drawing.Point(12, 51)
        Me.LblVap.Name = "LblVap"
        Me.LblVap.Size = New System.Drawing.Size(36, 13)
        Me.LblVap.TabIndex = 10
        Me.LblVap.Text = "Prefix:"
        Me.LblVap.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'VerPre
        '
        Me.VerPre.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VerPre.Location = New System.Drawing.Point(54, 49)
        Me.VerPre.Name = "VerPre"
        Me.VerPre.Size = New System.Drawing.Size(121, 20)
        Me.VerPre.TabIndex = 11
        '
        'LblVas
        '
        Me.LblVas.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblVas.AutoSize = True
        Me.LblVas.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblVas.Location = New System.Drawing.Point(12, 74)
        Me.LblVas.Name = "LblVas"
        Me.LblVas.Size = New System.Drawing.Size(36, 13)
        Me.LblVas.TabIndex = 12
        Me.LblVas.Text = "Suffix:"
        Me.LblVas.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'VerSuf
        '
        Me.VerSuf.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VerSuf.Location = New System.Drawing.Point(54, 72)
        Me.VerSuf.Name = "VerSuf"
        Me.VerSuf.Size = New System.Drawing.Size(121, 20)
        Me.VerSuf.TabIndex = 13
        Me.VerSuf.Text = " N"
        '
        'PrmFrm
        '
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrmFrm.Location = New System.Drawing.Point(6, 248)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Padding = New System.Windows.Forms.Padding(3, 3, 6, 6)
        Me.PrmFrm.Size = New System.Drawing.Size(463, 98)
        Me.PrmFrm.TabIndex = 6
        Me.PrmFrm.TabStop = False
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.ColumnCount = 6
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.Controls.Add(Me.LblSiz, 2, 0)
        Me.PrmLyo.Controls.Add(Me.TxtSiz, 3, 0)
        Me.PrmLyo.Controls.Add(Me.LblPre, 2, 1)
        Me.PrmLyo.Controls.Add(Me.NumDec, 3, 1)
        Me.PrmLyo.Controls.Add(Me.UseCom, 2, 2)
        Me.PrmLyo.Controls.Add(Me.LblTic, 4, 2)
        Me.PrmLyo.Controls.Add(Me.TicSiz, 5, 2)
        Me.PrmLyo.Controls.Add(Me.IntLin, 5, 0)
        Me.PrmLyo.Controls.Add(Me.IntTic, 5, 1)
        Me.PrmLyo.Controls.Add(Me.LblInt, 4, 0)
        Me.PrmLyo.Controls.Add(Me.LblLay, 0, 0)
        Me.PrmLyo.Controls.Add(Me.UseLay, 1, 0)
        Me.PrmLyo.Controls.Add(Me.LblSty, 0, 1)
        Me.PrmLyo.Controls.Add(Me.UseSty, 1, 1)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 3
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrmLyo.Size = New System.Drawing.Size(454, 76)
        Me.PrmLyo.TabIndex = 1
        '
        'LblSiz
        '
        Me.LblSiz.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblSiz.AutoSize = True
        Me.LblSiz.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblSiz.Location = New System.Drawing.Point(233, 6)
        Me.LblSiz.Name = "LblSiz"
        Me.LblSiz.Size = New System.Drawing.Size(54, 13)
        Me.LblSiz.TabIndex = 12
        Me.LblSiz.Text = "Text Size:"
        Me.LblSiz.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TxtSiz
        '
        Me.TxtSiz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtSiz.Location = New System.Drawing.Point(293, 3)
        Me.TxtSiz.Name = "TxtSiz"
        Me.TxtSiz.Size = New System.Drawing.Size(44, 20)
        Me.TxtSiz.TabIndex = 21
        Me.TxtSiz.Text = "10"
        '
        'LblPre
        '
        Me.LblPre.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblPre.AutoSize = True
        Me.LblPre.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblPre.Location = New System.Drawing.Point(234, 31)
        Me.LblPre.Name = "LblPre"
        Me.LblPre.Size = New System.Drawing.Size(53, 13)
        Me.LblPre.TabIndex = 14
        Me.LblPre.Text = "Precision:"
        Me.LblPre.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'NumDec
        '
        Me.NumDec.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NumDec.FormattingEnabled = True
        Me.NumDec.Location = New System.Drawing.Point(293, 28)
        Me.NumDec.Name = "NumDec"
        Me.NumDec.Size = New System.Drawing.Size(44, 21)
        Me.NumDec.TabIndex = 15
        Me.NumDec.Text = "0"
        '
        'UseCom
        '
        Me.UseCom.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.UseCom, 2)
        Me.UseCom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UseCom.Location = New System.Drawing.Point(233, 53)
        Me.UseCom.Name = "UseCom"
        Me.UseCom.Size = New System.Drawing.Size(94, 18)
        Me.UseCom.TabIndex = 27
        Me.UseCom.Text = "Use Commas"
        Me.UseCom.UseVisualStyleBackColor = True
        '
        'LblTic
        '
        Me.LblTic.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblTic.AutoSize = True
        Me.LblTic.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblTic.Location = New System.Drawing.Point(355, 56)
        Me.LblTic.Name = "LblTic"
        Me.LblTic.Size = New System.Drawing.Size(30, 13)
        Me.LblTic.TabIndex = 25
        Me.LblTic.Text = "Tics:"
        Me.LblTic.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TicSiz
        '
        Me.TicSiz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TicSiz.Location = New System.Drawing.Point(391, 53)
        Me.TicSiz.Name = "TicSiz"
        Me.TicSiz.Size = New System.Drawing.Size(60, 20)
        Me.TicSiz.TabIndex = 26
        Me.TicSiz.Text = "10"
        '
        'IntLin
        '
        Me.IntLin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.IntLin.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.IntLin.Location = New System.Drawing.Point(391, 3)
        Me.IntLin.Name = "IntLin"
        Me.IntLin.Size = New System.Drawing.Size(60, 17)
        Me.IntLin.TabIndex = 24
        Me.IntLin.Text = "Lines"
        Me.IntLin.UseVisualStyleBackColor = True
        '
        'IntTic
        '
        Me.IntTic.Checked = True
        Me.IntTic.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.IntTic.Location = New System.Drawing.Point(391, 28)
        Me.IntTic.Name = "IntTic"
        Me.IntTic.Size = New System.Drawing.Size(60, 19)
        Me.IntTic.TabIndex = 23
        Me.IntTic.TabStop = True
        Me.IntTic.Text = "Tics"
        Me.IntTic.UseVisualStyleBackColor = True
        '
        'LblInt
        '
        Me.LblInt.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblInt.AutoSize = True
        Me.LblInt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblInt.Location = New System.Drawing.Point(343, 6)
        Me.LblInt.Name = "LblInt"
        Me.LblInt.Size = New System.Drawing.Size(42, 13)
        Me.LblInt.TabIndex = 22
        Me.LblInt.Text = "Interior:"
        Me.LblInt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LblLay
        '
        Me.LblLay.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblLay.AutoSize = True
        Me.LblLay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblLay.Location = New System.Drawing.Point(3, 6)
        Me.LblLay.Name = "LblLay"
        Me.LblLay.Size = New System.Drawing.Size(36, 13)
        Me.LblLay.TabIndex = 18
        Me.LblLay.Text = "Layer:"
        Me.LblLay.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'UseLay
        '
        Me.UseLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UseLay.FormattingEnabled = True
        Me.UseLay.Location = New System.Drawing.Point(45, 3)
        Me.UseLay.Name = "UseLay"
        Me.UseLay.Size = New System.Drawing.Size(182, 21)
        Me.UseLay.TabIndex = 17
        '
        'LblSty
        '
        Me.LblSty.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblSty.AutoSize = True
        Me.LblSty.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblSty.Location = New System.Drawing.Point(6, 31)
        Me.LblSty.Name = "LblSty"
        Me.LblSty.Size = New System.Drawing.Size(33, 13)
        Me.LblSty.TabIndex = 10
        Me.LblSty.Text = "Style:"
        Me.LblSty.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'UseSty
        '
        Me.UseSty.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UseSty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UseSty.FormattingEnabled = True
        Me.UseSty.Location = New System.Drawing.Point(45, 28)
        Me.UseSty.Name = "UseSty"
        Me.UseSty.Size = New System.Drawing.Size(182, 21)
        Me.UseSty.TabIndex = 19
        '
        'VerDec
        '
        Me.VerDec.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VerDec.FormattingEnabled = True
        Me.VerDec.Location = New System.Drawing.Point(190, 61)
        Me.VerDec.Name = "VerDec"
        Me.VerDec.Size = New System.Drawing.Size(1, 21)
        Me.VerDec.TabIndex = 15
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShoHlp.Location = New System.Drawing.Point(289, 352)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(90, 26)
        Me.ShoHlp.TabIndex = 7
        Me.ShoHlp.Text = "Help ..."
        '
        'DrawGridGen
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(477, 387)
        Me.Controls.Add(Me.ShoHlp)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.Accept)
        Me.Controls.Add(Me.PrmFrm)
        Me.Controls.Add(Me.VerFrm)
        Me.Controls.Add(Me.HorFrm)
        Me.Controls.Add(Me.TicFrm)
        Me.Controls.Add(Me.LabFrm)
        Me.Controls.Add(Me.CrdFrm)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DrawGridGen"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Gridline Generator"
        Me.CrdFrm.ResumeLayout(False)
        Me.OptLyo.ResumeLayout(False)
        Me.CrdLyo.ResumeLayout(False)
        Me.CrdLyo.PerformLayout()
        Me.LabFrm.ResumeLayout(False)
        Me.LblLyo.ResumeLayout(False)
        Me.TicFrm.ResumeLayout(False)
        Me.TicLyo.ResumeLayout(False)
        Me.HorFrm.ResumeLayout(False)
        Me.HorLyo.ResumeLayout(False)
        Me.HorLyo.PerformLayout()
        Me.VerFrm.ResumeLayout(False)
        Me.VerLyo.ResumeLayout(False)
        Me.VerLyo.PerformLayout()
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents CrdFrm As System.Windows.Forms.GroupBox
    Friend WithEvents CrdExt As System.Windows.Forms.Button
    Friend WithEvents CrdLim As System.Windows.Forms.Button
    Friend WithEvents CrdPik As System.Windows.Forms.Button
    Friend WithEvents CrdLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LblLlc As System.Windows.Forms.Label
    Friend WithEvents LblUre As System.Windows.Forms.Label
    Friend WithEvents LowEas As System.Windows.Forms.TextBox
    Friend WithEvents LblLle As System.Windows.Forms.Label
    Friend WithEvents LblLln As System.Windows.Forms.Label
    Friend WithEvents LblUrc As System.Windows.Forms.Label
    Friend WithEvents LblUrn As System.Windows.Forms.Label
    Friend WithEvents LowNor As System.Windows.Forms.TextBox
    Friend WithEvents HghNor As System.Windows.Forms.TextBox
    Friend WithEvents HghEas As System.Windows.Forms.TextBox
    Friend WithEvents LabFrm As System.Windows.Forms.GroupBox
    Friend WithEvents LblLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LabLft As System.Windows.Forms.CheckBox
    Friend WithEvents LabBot As System.Windows.Forms.CheckBox
    Friend WithEvents LabRgt As System.Windows.Forms.CheckBox
    Friend WithEvents LabTop As System.Windows.Forms.CheckBox
    Friend WithEvents TicFrm As System.Windows.Forms.GroupBox
    Friend WithEvents TicLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TicRgt As System.Windows.Forms.CheckBox
    Friend WithEvents TicTop As System.Windows.Forms.CheckBox
    Friend WithEvents TicLft As System.Windows.Forms.CheckBox
    Friend WithEvents TicBot As System.Windows.Forms.CheckBox
    Friend WithEvents HorFrm As System.Windows.Forms.GroupBox
    Friend WithEvents HorLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LblHai As System.Windows.Forms.Label
    Friend WithEvents HorInt As System.Windows.Forms.TextBox
    Friend WithEvents HorDrw As System.Windows.Forms.CheckBox
    Friend WithEvents LblHap As System.Windows.Forms.Label
    Friend WithEvents HorPre As System.Windows.Forms.TextBox
    Friend WithEvents LblHas As System.Windows.Forms.Label
    Friend WithEvents HorSuf As System.Windows.Forms.TextBox
    Friend WithEvents VerFrm As System.Windows.Forms.GroupBox
    Friend WithEvents VerLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LblVai As System.Windows.Forms.Label
    Friend WithEvents VerInt As System.Windows.Forms.TextBox
    Friend WithEvents VerDrw As System.Windows.Forms.CheckBox
    Friend WithEvents LblVap As System.Windows.Forms.Label
    Friend WithEvents VerPre As System.Windows.Forms.TextBox
    Friend WithEvents LblVas As System.Windows.Forms.Label
    Friend WithEvents VerSuf As System.Windows.Forms.TextBox
    Friend WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents NumDec As System.Windows.Forms.ComboBox
    Friend WithEvents LblPre As System.Windows.Forms.Label
    Friend WithEvents TxtSiz As System.Windows.Forms.TextBox
    Friend WithEvents LblSiz As System.Windows.Forms.Label
    Friend WithEvents LblSty As System.Windows.Forms.Label
    Friend WithEvents LblLay As System.Windows.Forms.Label
    Friend WithEvents VerDec As System.Windows.Forms.ComboBox
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents LblInt As System.Windows.Forms.Label
    Friend WithEvents IntTic As System.Windows.Forms.RadioButton
    Friend WithEvents IntLin As System.Windows.Forms.RadioButton
    Friend WithEvents OptLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TicSiz As System.Windows.Forms.TextBox
    Friend WithEvents LblTic As System.Windows.Forms.Label
    Friend WithEvents BtnImg As System.Windows.Forms.ImageList
    Friend WithEvents UseCom As System.Windows.Forms.CheckBox
    Friend WithEvents UseLay As System.Windows.Forms.ComboBox
    Friend WithEvents UseSty As System.Windows.Forms.ComboBox

End Class

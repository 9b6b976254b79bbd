Partial Class DwgProcess
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DwgProcess))
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle93 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle77 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle92 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle105 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle29 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle58 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle30 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle31 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle32 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle33 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle34 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle39 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle38 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle44 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle43 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle48 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle53 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle45 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle55 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle42 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TabCon = New System.Windows.Forms.TabControl()
        Me._Blocks = New System.Windows.Forms.TabPage()
        Me.BlkLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BlkCntBar = New System.Windows.Forms.ToolStrip()
        Me.BlocksCntCpy = New System.Windows.Forms.ToolStripButton()
        Me.BlocksCntSav = New System.Windows.Forms.ToolStripButton()
        Me.BlocksCntPrt = New System.Windows.Forms.ToolStripButton()
        Me.BlocksCntTbl = New System.Windows.Forms.ToolStripButton()
        Me.BlocksCntExl = New System.Windows.Forms.ToolStripButton()
        Me.BlocksCntWrd = New System.Windows.Forms.ToolStripButton()
        Me.BlkResBar = New System.Windows.Forms.ToolStrip()
        Me.BlocksDetSel = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BlocksDetCpy = New System.Windows.Forms.ToolStripButton()
        Me.BlocksDetSav = New System.Windows.Forms.ToolStripButton()
        Me.BlocksDetPrt = New System.Windows.Forms.ToolStripButton()
        Me.BlocksDetTbl = New System.Windows.Forms.ToolStripButton()
        Me.BlocksDetExl = New System.Windows.Forms.ToolStripButton()
        Me.BlocksDetWrd = New System.Windows.Forms.ToolStripButton()
        Me.BlocksDetGrd = New System.Windows.Forms.DataGridView()
        Me.BlocksCntGrd = New System.Windows.Forms.DataGridView()
        Me.BlkCntNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BlkCntTot = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Delete = New System.Windows.Forms.TabPage()
        Me.DelFrm = New System.Windows.Forms.GroupBox()
        Me.DelLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.DelBar = New System.Windows.Forms.ToolStrip()
        Me.DelBarLod = New System.Windows.Forms.ToolStripButton()
        Me.DelBarSav = New System.Windows.Forms.ToolStripButton()
        Me.DelBlkTog = New System.Windows.Forms.CheckBox()
        Me.DelBlkFld = New System.Windows.Forms.TextBox()
        Me._Extract = New System.Windows.Forms.TabPage()
        Me.ExtractLayout0 = New System.Windows.Forms.TableLayoutPanel()
        Me.ExtRes = New System.Windows.Forms.GroupBox()
        Me.ExtractLayout1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ExtractResults = New System.Windows.Forms.RichTextBox()
        Me.ExtractCopy = New System.Windows.Forms.Button()
        Me.ExtractSave = New System.Windows.Forms.Button()
        Me.ExtPrp = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.ExtTit = New System.Windows.Forms.CheckBox()
        Me.ExtCus = New System.Windows.Forms.CheckBox()
        Me.ExtSub = New System.Windows.Forms.CheckBox()
        Me.ExtLsb = New System.Windows.Forms.CheckBox()
        Me.ExtCom = New System.Windows.Forms.CheckBox()
        Me.ExtKey = New System.Windows.Forms.CheckBox()
        Me.ExtAut = New System.Windows.Forms.CheckBox()
        Me.ExtRev = New System.Windows.Forms.CheckBox()
        Me.ExtObj = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ExtTxt = New System.Windows.Forms.CheckBox()
        Me.ExtTbl = New System.Windows.Forms.CheckBox()
        Me.ExtMtx = New System.Windows.Forms.CheckBox()
        Me.ExtLea = New System.Windows.Forms.CheckBox()
        Me.ExtDim = New System.Windows.Forms.CheckBox()
        Me.ExtAtt = New System.Windows.Forms.CheckBox()
        Me.ExtMle = New System.Windows.Forms.CheckBox()
        Me._Layer = New System.Windows.Forms.TabPage()
        Me.LayerLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.LayerRowAdd = New System.Windows.Forms.Button()
        Me.LayerPrcGrd = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._On = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Freeze = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Lock = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Color = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Linetype = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Lineweight = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._PlotStyle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Plot = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Desc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LayerFilSav = New System.Windows.Forms.Button()
        Me.LayerRowDel = New System.Windows.Forms.Button()
        Me.LayerDatSel = New System.Windows.Forms.Button()
        Me.LayerFilLod = New System.Windows.Forms.Button()
        Me.LayerDatClr = New System.Windows.Forms.Button()
        Me._PropSet = New System.Windows.Forms.TabPage()
        Me.PrpLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrpGrd = New System.Windows.Forms.DataGridView()
        Me.PrpNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrpVal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrpFL8 = New System.Windows.Forms.TextBox()
        Me.PrpFL7 = New System.Windows.Forms.TextBox()
        Me.PrpFL6 = New System.Windows.Forms.TextBox()
        Me.PrpRev = New System.Windows.Forms.CheckBox()
        Me.PrpFL5 = New System.Windows.Forms.TextBox()
        Me.PrpLsb = New System.Windows.Forms.CheckBox()
        Me.PrpHlb = New System.Windows.Forms.CheckBox()
        Me.PrpFL4 = New System.Windows.Forms.TextBox()
        Me.PrpFL3 = New System.Windows.Forms.TextBox()
        Me.PrpFL2 = New System.Windows.Forms.TextBox()
        Me.PrpTit = New System.Windows.Forms.CheckBox()
        Me.PrpCom = New System.Windows.Forms.CheckBox()
        Me.PrpFL1 = New System.Windows.Forms.TextBox()
        Me.PrpSub = New System.Windows.Forms.CheckBox()
        Me.PrpAut = New System.Windows.Forms.CheckBox()
        Me.PrpKey = New System.Windows.Forms.CheckBox()
        Me.PrpBar = New System.Windows.Forms.ToolStrip()
        Me.PrpAcq = New System.Windows.Forms.ToolStripButton()
        Me.PrpClp = New System.Windows.Forms.ToolStripButton()
        Me.PrpDat = New System.Windows.Forms.DataGridView()
        Me._Purge = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.PurTbl = New System.Windows.Forms.TableLayoutPanel()
        Me.DicPan = New System.Windows.Forms.Panel()
        Me.DicLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PurExc = New System.Windows.Forms.TextBox()
        Me.PurAll = New System.Windows.Forms.RadioButton()
        Me.PurSpc = New System.Windows.Forms.RadioButton()
        Me.PurInc = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PurSty = New System.Windows.Forms.CheckBox()
        Me.PurDot = New System.Windows.Forms.CheckBox()
        Me.PurDic = New System.Windows.Forms.CheckBox()
        Me.PurAnn = New System.Windows.Forms.CheckBox()
        Me.PurUcs = New System.Windows.Forms.CheckBox()
        Me.PurGrp = New System.Windows.Forms.CheckBox()
        Me.PurVue = New System.Windows.Forms.CheckBox()
        Me.PurDim = New System.Windows.Forms.CheckBox()
        Me.PurLay = New System.Windows.Forms.CheckBox()
        Me.PurAid = New System.Windows.Forms.CheckBox()
        Me.PurBlk = New System.Windows.Forms.CheckBox()
        Me.PurLtp = New System.Windows.Forms.CheckBox()
        Me.PurPcf = New System.Windows.Forms.CheckBox()
        Me.PurDep = New System.Windows.Forms.CheckBox()
        Me.GrpPan = New System.Windows.Forms.Panel()
        Me.PurGrA = New System.Windows.Forms.RadioButton()
        Me.PurGrE = New System.Windows.Forms.RadioButton()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.PurEmp = New System.Windows.Forms.CheckBox()
        Me.PurZer = New System.Windows.Forms.CheckBox()
        Me.PurFlt = New System.Windows.Forms.CheckBox()
        Me.PurSta = New System.Windows.Forms.CheckBox()
        Me.PurLmn = New System.Windows.Forms.CheckBox()
        Me.Frame8 = New System.Windows.Forms.GroupBox()
        Me.PurBla = New System.Windows.Forms.CheckBox()
        Me._Redefine = New System.Windows.Forms.TabPage()
        Me.RedGrd = New System.Windows.Forms.DataGridView()
        Me.RedBlk = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RedFil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RedBar = New System.Windows.Forms.ToolStrip()
        Me.RedNew = New System.Windows.Forms.ToolStripButton()
        Me.RedAdd = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.RedIns = New System.Windows.Forms.ToolStripButton()
        Me.RedWid = New System.Windows.Forms.ToolStripButton()
        Me._Rename = New System.Windows.Forms.TabPage()
        Me.RenameLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.RenAdd = New System.Windows.Forms.Button()
        Me.RenGrd = New System.Windows.Forms.DataGridView()
        Me._Object = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me._OldName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._NewName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RenSav = New System.Windows.Forms.Button()
        Me.RenDel = New System.Windows.Forms.Button()
        Me.RenSel = New System.Windows.Forms.Button()
        Me.RenLod = New System.Windows.Forms.Button()
        Me.RenClr = New System.Windows.Forms.Button()
        Me._Repath = New System.Windows.Forms.TabPage()
        Me.RepathLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.RepathRowAdd = New System.Windows.Forms.Button()
        Me.RepathPrcGrd = New System.Windows.Forms.DataGridView()
        Me._RepathObject = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me._RepathMatch = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me._RepathFind = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._RepathReplace = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RepathFilSav = New System.Windows.Forms.Button()
        Me.RepathRowDel = New System.Windows.Forms.Button()
        Me.RepathFilLod = New System.Windows.Forms.Button()
        Me.RepathRowClr = New System.Windows.Forms.Button()
        Me._Replace = New System.Windows.Forms.TabPage()
        Me.ReplaceLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.ReplaceRepGrd = New System.Windows.Forms.DataGridView()
        Me.DataGridViewComboBoxColumn1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.DataGridViewComboBoxColumn2 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.ReplacePrcLst = New System.Windows.Forms.ListBox()
        Me.AssignLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.ReplaceLoad = New System.Windows.Forms.Button()
        Me.ReplaceSave = New System.Windows.Forms.Button()
        Me.ReplaceSort = New System.Windows.Forms.Button()
        Me.ReplaceAdd = New System.Windows.Forms.Button()
        Me.ReplaceDelete = New System.Windows.Forms.Button()
        Me.ReplaceClear = New System.Windows.Forms.Button()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.RepObjTyp = New System.Windows.Forms.ComboBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.ReplaceFndGrd = New System.Windows.Forms.DataGridView()
        Me._Field = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me._Operator = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me._Value = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._SetVar = New System.Windows.Forms.TabPage()
        Me.VarGrd = New System.Windows.Forms.DataGridView()
        Me.VarNam = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.VarVal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VarBar = New System.Windows.Forms.ToolStrip()
        Me.VarNew = New System.Windows.Forms.ToolStripButton()
        Me.VarLod = New System.Windows.Forms.ToolStripButton()
        Me.VarSav = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.VarGet = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.VarAdd = New System.Windows.Forms.ToolStripButton()
        Me.VarDel = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.VarPrt = New System.Windows.Forms.ToolStripButton()
        Me._States = New System.Windows.Forms.TabPage()
        Me.StaGrd = New System.Windows.Forms.DataGridView()
        Me.StaCom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StaPrm = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StaBar = New System.Windows.Forms.ToolStrip()
        Me.StaNew = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.StaCmd = New System.Windows.Forms.ToolStripComboBox()
        Me.StaAdd = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.StaDel = New System.Windows.Forms.ToolStripButton()
        Me.StaMup = New System.Windows.Forms.ToolStripButton()
        Me.StaMdn = New System.Windows.Forms.ToolStripButton()
        Me._Tables = New System.Windows.Forms.TabPage()
        Me.TablesResGrd = New System.Windows.Forms.DataGridView()
        Me.TblBar = New System.Windows.Forms.ToolStrip()
        Me.TablesObjTyp = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TablesClpCpy = New System.Windows.Forms.ToolStripButton()
        Me.TablesFilSav = New System.Windows.Forms.ToolStripButton()
        Me.TablesPrint = New System.Windows.Forms.ToolStripButton()
        Me.TablesDrwTbl = New System.Windows.Forms.ToolStripButton()
        Me.TablesExpExl = New System.Windows.Forms.ToolStripButton()
        Me.TablesExpWrd = New System.Windows.Forms.ToolStripButton()
        Me.PreDat = New System.Windows.Forms.CheckBox()
        Me.DwgBak = New System.Windows.Forms.CheckBox()
        Me.CmdLst = New System.Windows.Forms.ListBox()
        Me.CmdFrm = New System.Windows.Forms.GroupBox()
        Me.CmdLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.CmdNam = New System.Windows.Forms.ComboBox()
        Me.CmdBar = New System.Windows.Forms.ToolStrip()
        Me.CmdAdd = New System.Windows.Forms.ToolStripButton()
        Me.CmdDel = New System.Windows.Forms.ToolStripButton()
        Me.CmdMup = New System.Windows.Forms.ToolStripButton()
        Me.CmdMdn = New System.Windows.Forms.ToolStripButton()
        Me.StartStop = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Help = New System.Windows.Forms.Button()
        Me.Status = New System.Windows.Forms.StatusStrip()
        Me.OvrBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ProLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.DwgVer = New System.Windows.Forms.ComboBox()
        Me.DwgLab = New System.Windows.Forms.Label()
        Me.BotPan = New System.Windows.Forms.Panel()
        Me.BotLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.CreLog = New System.Windows.Forms.CheckBox()
        Me.PrcFrm = New System.Windows.Forms.GroupBox()
        Me.DwgLst = New ToolPac.CtlDwgProc()
        Me.RedPos = New System.Windows.Forms.ToolStripButton()
        Me.TabCon.SuspendLayout()
        Me._Blocks.SuspendLayout()
        Me.BlkLyo.SuspendLayout()
        Me.BlkCntBar.SuspendLayout()
        Me.BlkResBar.SuspendLayout()
        CType(Me.BlocksDetGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BlocksCntGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._Delete.SuspendLayout()
        Me.DelFrm.SuspendLayout()
        Me.DelLyo.SuspendLayout()
        Me.DelBar.SuspendLayout()
        Me._Extract.SuspendLayout()
        Me.ExtractLayout0.SuspendLayout()
        Me.ExtRes.SuspendLayout()
        Me.ExtractLayout1.SuspendLayout()
        Me.ExtPrp.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.ExtObj.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me._Layer.SuspendLayout()
        Me.LayerLayout.SuspendLayout()
        CType(Me.LayerPrcGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._PropSet.SuspendLayout()
        Me.PrpLyo.SuspendLayout()
        CType(Me.PrpGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PrpBar.SuspendLayout()
        CType(Me.PrpDat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._Purge.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.PurTbl.SuspendLayout()
        Me.DicPan.SuspendLayout()
        Me.DicLyo.SuspendLayout()
        Me.GrpPan.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.Frame8.SuspendLayout()
        Me._Redefine.SuspendLayout()
        CType(Me.RedGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RedBar.SuspendLayout()
        Me._Rename.SuspendLayout()
        Me.RenameLayout.SuspendLayout()
        CType(Me.RenGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._Repath.SuspendLayout()
        Me.RepathLayout.SuspendLayout()
        CType(Me.RepathPrcGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._Replace.SuspendLayout()
        Me.ReplaceLayout.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        CType(Me.ReplaceRepGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox9.SuspendLayout()
        Me.AssignLayout.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        CType(Me.ReplaceFndGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SetVar.SuspendLayout()
        CType(Me.VarGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.VarBar.SuspendLayout()
        Me._States.SuspendLayout()
        CType(Me.StaGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StaBar.SuspendLayout()
        Me._Tables.SuspendLayout()
        CType(Me.TablesResGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TblBar.SuspendLayout()
        Me.CmdFrm.SuspendLayout()
        Me.CmdLyo.SuspendLayout()
        Me.CmdBar.SuspendLayout()
        Me.Status.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.ProLyo.SuspendLayout()
        Me.BotPan.SuspendLayout()
        Me.BotLyo.SuspendLayout()
        Me.PrcFrm.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabCon
        '
        Me.TabCon.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.TabCon.Controls.Add(Me._Blocks)
        Me.TabCon.Controls.Add(Me._Delete)
        Me.TabCon.Controls.Add(Me._Extract)
        Me.TabCon.Controls.Add(Me._Layer)
        Me.TabCon.Controls.Add(Me._PropSet)
        Me.TabCon.Controls.Add(Me._Purge)
        Me.TabCon.Controls.Add(Me._Redefine)
        Me.TabCon.Controls.Add(Me._Rename)
        Me.TabCon.Controls.Add(Me._Repath)
        Me.TabCon.Controls.Add(Me._Replace)
        Me.TabCon.Controls.Add(Me._SetVar)
        Me.TabCon.Controls.Add(Me._States)
        Me.TabCon.Controls.Add(Me._Tables)
        Me.TabCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabCon.Location = New System.Drawing.Point(6, 16)
        Me.TabCon.Name = "TabCon"
        Me.TabCon.Padding = New System.Drawing.Point(0, 0)
        Me.TabCon.SelectedIndex = 0
        Me.TabCon.Size = New System.Drawing.Size(664, 348)
        Me.TabCon.TabIndex = 11
        '
        '_Blocks
        '
        Me._Blocks.Controls.Add(Me.BlkLyo)
        Me._Blocks.Location = New System.Drawing.Point(4, 25)
        Me._Blocks.Name = "_Blocks"
        Me._Blocks.Size = New System.Drawing.Size(656, 319)
        Me._Blocks.TabIndex = 9
        Me._Blocks.Text = "Blocks"
        Me._Blocks.UseVisualStyleBackColor = True
        '
        'BlkLyo
        '
        Me.BlkLyo.ColumnCount = 2
        Me.BlkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.BlkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BlkLyo.Controls.Add(Me.BlkCntBar, 0, 0)
        Me.BlkLyo.Controls.Add(Me.BlkResBar, 1, 0)
        Me.BlkLyo.Controls.Add(Me.BlocksDetGrd, 1, 1)
        Me.BlkLyo.Controls.Add(Me.BlocksCntGrd, 0, 1)
        Me.BlkLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkLyo.Location = New System.Drawing.Point(0, 0)
        Me.BlkLyo.Name = "BlkLyo"
        Me.BlkLyo.RowCount = 2
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BlkLyo.Size = New System.Drawing.Size(656, 319)
        Me.BlkLyo.TabIndex = 9
        '
        'BlkCntBar
        '
        Me.BlkCntBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkCntBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.BlkCntBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BlocksCntCpy, Me.BlocksCntSav, Me.BlocksCntPrt, Me.BlocksCntTbl, Me.BlocksCntExl, Me.BlocksCntWrd})
        Me.BlkCntBar.Location = New System.Drawing.Point(0, 0)
        Me.BlkCntBar.Name = "BlkCntBar"
        Me.BlkCntBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.BlkCntBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.BlkCntBar.Size = New System.Drawing.Size(200, 26)
        Me.BlkCntBar.TabIndex = 9
        '
        'BlocksCntCpy
        '
        Me.BlocksCntCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BlocksCntCpy.Image = CType(resources.GetObject("BlocksCntCpy.Image"), System.Drawing.Image)
        Me.BlocksCntCpy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BlocksCntCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.BlocksCntCpy.Name = "BlocksCntCpy"
        Me.BlocksCntCpy.Size = New System.Drawing.Size(23, 20)
        Me.BlocksCntCpy.Text = "Copy to Clipboard"
        '
        'BlocksCntSav
        '
        Me.BlocksCntSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BlocksCntSav.Image = CType(resources.GetObject("BlocksCntSav.Image"), System.Drawing.Image)
        Me.BlocksCntSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BlocksCntSav.ImageTransparentColor = System.Drawing.Color.White
        Me.BlocksCntSav.Name = "BlocksCntSav"
        Me.BlocksCntSav.Size = New System.Drawing.Size(23, 20)
        Me.BlocksCntSav.Text = "Save"
        '
        'BlocksCntPrt
        '
        Me.BlocksCntPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BlocksCntPrt.Image = CType(resources.GetObject("BlocksCntPrt.Image"), System.Drawing.Image)
        Me.BlocksCntPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BlocksCntPrt.ImageTransparentColor = System.Drawing.Color.White
        Me.BlocksCntPrt.Name = "BlocksCntPrt"
        Me.BlocksCntPrt.Size = New System.Drawing.Size(23, 20)
        Me.BlocksCntPrt.Text = "Print"
        '
        'BlocksCntTbl
        '
        Me.BlocksCntTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BlocksCntTbl.Image = CType(resources.GetObject("BlocksCntTbl.Image"), System.Drawing.Image)
        Me.BlocksCntTbl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BlocksCntTbl.ImageTransparentColor = System.Drawing.Color.White
        Me.BlocksCntTbl.Name = "BlocksCntTbl"
        Me.BlocksCntTbl.Size = New System.Drawing.Size(23, 20)
        Me.BlocksCntTbl.Text = "Place as Table"
        '
        'BlocksCntExl
        '
        Me.BlocksCntExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BlocksCntExl.Image = CType(resources.GetObject("BlocksCntExl.Image"), System.Drawing.Image)
        Me.BlocksCntExl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BlocksCntExl.ImageTransparentColor = System.Drawing.Color.White
        Me.BlocksCntExl.Name = "BlocksCntExl"
        Me.BlocksCntExl.Size = New System.Drawing.Size(23, 20)
        Me.BlocksCntExl.Text = "Export To Excel"
        '
        'BlocksCntWrd
        '
        Me.BlocksCntWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BlocksCntWrd.Image = CType(resources.GetObject("BlocksCntWrd.Image"), System.Drawing.Image)
        Me.BlocksCntWrd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BlocksCntWrd.ImageTransparentColor = System.Drawing.Color.White
        Me.BlocksCntWrd.Name = "BlocksCntWrd"
        Me.BlocksCntWrd.Size = New System.Drawing.Size(23, 20)
        Me.BlocksCntWrd.Text = "Export to Word"
        '
        'BlkResBar
        '
        Me.BlkResBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkResBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.BlkResBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BlocksDetSel, Me.ToolStripSeparator1, Me.BlocksDetCpy, Me.BlocksDetSav, Me.BlocksDetPrt, Me.BlocksDetTbl, Me.BlocksDetExl, Me.BlocksDetWrd})
        Me.BlkResBar.Location = New System.Drawing.Point(200, 0)
        Me.BlkResBar.Name = "BlkResBar"
        Me.BlkResBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.BlkResBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.BlkResBar.Size = New System.Drawing.Size(456, 26)
        Me.BlkResBar.TabIndex = 7
        '
        'BlocksDetSel
        '
        Me.BlocksDetSel.AutoSize = False
        Me.BlocksDetSel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BlocksDetSel.Enabled = False
        Me.BlocksDetSel.Items.AddRange(New Object() {"AppID", "Block", "DimStyle", "Group", "Layer", "Layout", "Linetype", "Properties", "TableStyle", "TextStyle", "UCS", "View", "Xref"})
        Me.BlocksDetSel.Name = "BlocksDetSel"
        Me.BlocksDetSel.Size = New System.Drawing.Size(198, 23)
        Me.BlocksDetSel.Sorted = True
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 23)
        '
        'BlocksDetCpy
        '
        Me.BlocksDetCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BlocksDetCpy.Image = CType(resources.GetObject("BlocksDetCpy.Image"), System.Drawing.Image)
        Me.BlocksDetCpy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BlocksDetCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.BlocksDetCpy.Name = "BlocksDetCpy"
        Me.BlocksDetCpy.Size = New System.Drawing.Size(23, 20)
        Me.BlocksDetCpy.Text = "Copy to Clipboard"
        '
        'BlocksDetSav
        '
        Me.BlocksDetSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BlocksDetSav.Image = CType(resources.GetObject("BlocksDetSav.Image"), System.Drawing.Image)
        Me.BlocksDetSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BlocksDetSav.ImageTransparentColor = System.Drawing.Color.White
        Me.BlocksDetSav.Name = "BlocksDetSav"
        Me.BlocksDetSav.Size = New System.Drawing.Size(23, 20)
        Me.BlocksDetSav.Text = "Save"
        '
        'BlocksDetPrt
        '
        Me.BlocksDetPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BlocksDetPrt.Image = CType(resources.GetObject("BlocksDetPrt.Image"), System.Drawing.Image)
        Me.BlocksDetPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BlocksDetPrt.ImageTransparentColor = System.Drawing.Color.White
        Me.BlocksDetPrt.Name = "BlocksDetPrt"
        Me.BlocksDetPrt.Size = New System.Drawing.Size(23, 20)
        Me.BlocksDetPrt.Text = "Print"
        '
        'BlocksDetTbl
        '
        Me.BlocksDetTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BlocksDetTbl.Image = CType(resources.GetObject("BlocksDetTbl.Image"), System.Drawing.Image)
        Me.BlocksDetTbl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BlocksDetTbl.ImageTransparentColor = System.Drawing.Color.White
        Me.BlocksDetTbl.Name = "BlocksDetTbl"
        Me.BlocksDetTbl.Size = New System.Drawing.Size(23, 20)
        Me.BlocksDetTbl.Text = "Place as Table"
        '
        'BlocksDetExl
        '
        Me.BlocksDetExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BlocksDetExl.Image = CType(resources.GetObject("BlocksDetExl.Image"), System.Drawing.Image)
        Me.BlocksDetExl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BlocksDetExl.ImageTransparentColor = System.Drawing.Color.White
        Me.BlocksDetExl.Name = "BlocksDetExl"
        Me.BlocksDetExl.Size = New System.Drawing.Size(23, 20)
        Me.BlocksDetExl.Text = "Export To Excel"
        '
        'BlocksDetWrd
        '
        Me.BlocksDetWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BlocksDetWrd.Image = CType(resources.GetObject("BlocksDetWrd.Image"), System.Drawing.Image)
        Me.BlocksDetWrd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BlocksDetWrd.ImageTransparentColor = System.Drawing.Color.White
        Me.BlocksDetWrd.Name = "BlocksDetWrd"
        Me.BlocksDetWrd.Size = New System.Drawing.Size(23, 20)
        Me.BlocksDetWrd.Text = "Export to Word"
        '
        'BlocksDetGrd
        '
        Me.BlocksDetGrd.AllowUserToAddRows = False
        Me.BlocksDetGrd.AllowUserToDeleteRows = False
        Me.BlocksDetGrd.AllowUserToResizeColumns = False
        Me.BlocksDetGrd.AllowUserToResizeRows = False
        Me.BlocksDetGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle25.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle25.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle25.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle25.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle25.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle25.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.BlocksDetGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle25
        Me.BlocksDetGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle93.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle93.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle93.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle93.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle93.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle93.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle93.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.BlocksDetGrd.DefaultCellStyle = DataGridViewCellStyle93
        Me.BlocksDetGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlocksDetGrd.Location = New System.Drawing.Point(203, 29)
        Me.BlocksDetGrd.Name = "BlocksDetGrd"
        Me.BlocksDetGrd.RowHeadersVisible = False
        Me.BlocksDetGrd.Size = New System.Drawing.Size(450, 287)
        Me.BlocksDetGrd.TabIndex = 8
        '
        'BlocksCntGrd
        '
        Me.BlocksCntGrd.AllowUserToAddRows = False
        Me.BlocksCntGrd.AllowUserToDeleteRows = False
        Me.BlocksCntGrd.AllowUserToResizeRows = False
        Me.BlocksCntGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.BlocksCntGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.BlocksCntGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.BlkCntNam, Me.BlkCntTot})
        Me.BlocksCntGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlocksCntGrd.Location = New System.Drawing.Point(3, 29)
        Me.BlocksCntGrd.Name = "BlocksCntGrd"
        Me.BlocksCntGrd.RowHeadersVisible = False
        Me.BlocksCntGrd.Size = New System.Drawing.Size(194, 287)
        Me.BlocksCntGrd.TabIndex = 10
        '
        'BlkCntNam
        '
        Me.BlkCntNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle77.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.BlkCntNam.DefaultCellStyle = DataGridViewCellStyle77
        Me.BlkCntNam.HeaderText = "Name"
        Me.BlkCntNam.Name = "BlkCntNam"
        Me.BlkCntNam.ReadOnly = True
        '
        'BlkCntTot
        '
        Me.BlkCntTot.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle92.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.BlkCntTot.DefaultCellStyle = DataGridViewCellStyle92
        Me.BlkCntTot.HeaderText = "Count"
        Me.BlkCntTot.Name = "BlkCntTot"
        Me.BlkCntTot.ReadOnly = True
        Me.BlkCntTot.Width = 60
        '
        '_Delete
        '
        Me._Delete.Controls.Add(Me.DelFrm)
        Me._Delete.Location = New System.Drawing.Point(4, 25)
        Me._Delete.Name = "_Delete"
        Me._Delete.Size = New System.Drawing.Size(656, 319)
        Me._Delete.TabIndex = 15
        Me._Delete.Text = "Delete"
        Me._Delete.UseVisualStyleBackColor = True
        '
        'DelFrm
        '
        Me.DelFrm.BackColor = System.Drawing.SystemColors.Control
        Me.DelFrm.Controls.Add(Me.DelLyo)
        Me.DelFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DelFrm.Location = New System.Drawing.Point(0, 0)
        Me.DelFrm.Name = "DelFrm"
        Me.DelFrm.Size = New System.Drawing.Size(656, 319)
        Me.DelFrm.TabIndex = 45
        Me.DelFrm.TabStop = False
        Me.DelFrm.Text = "Objects"
        '
        'DelLyo
        '
        Me.DelLyo.ColumnCount = 3
        Me.DelLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DelLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DelLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DelLyo.Controls.Add(Me.DelBar, 2, 0)
        Me.DelLyo.Controls.Add(Me.DelBlkTog, 0, 0)
        Me.DelLyo.Controls.Add(Me.DelBlkFld, 1, 0)
        Me.DelLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DelLyo.Location = New System.Drawing.Point(3, 16)
        Me.DelLyo.Name = "DelLyo"
        Me.DelLyo.RowCount = 2
        Me.DelLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.DelLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.DelLyo.Size = New System.Drawing.Size(650, 300)
        Me.DelLyo.TabIndex = 32
        '
        'DelBar
        '
        Me.DelBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DelBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.DelBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DelBarLod, Me.DelBarSav})
        Me.DelBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.DelBar.Location = New System.Drawing.Point(626, 0)
        Me.DelBar.Name = "DelBar"
        Me.DelBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.DelLyo.SetRowSpan(Me.DelBar, 2)
        Me.DelBar.Size = New System.Drawing.Size(24, 300)
        Me.DelBar.TabIndex = 99
        '
        'DelBarLod
        '
        Me.DelBarLod.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DelBarLod.Image = CType(resources.GetObject("DelBarLod.Image"), System.Drawing.Image)
        Me.DelBarLod.ImageTransparentColor = System.Drawing.Color.White
        Me.DelBarLod.Name = "DelBarLod"
        Me.DelBarLod.Size = New System.Drawing.Size(22, 20)
        Me.DelBarLod.Text = "Load Settings"
        '
        'DelBarSav
        '
        Me.DelBarSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DelBarSav.Image = CType(resources.GetObject("DelBarSav.Image"), System.Drawing.Image)
        Me.DelBarSav.ImageTransparentColor = System.Drawing.Color.White
        Me.DelBarSav.Name = "DelBarSav"
        Me.DelBarSav.Size = New System.Drawing.Size(22, 20)
        Me.DelBarSav.Text = "Save Settings"
        '
        'DelBlkTog
        '
        Me.DelBlkTog.AutoSize = True
        Me.DelBlkTog.BackColor = System.Drawing.SystemColors.Control
        Me.DelBlkTog.Location = New System.Drawing.Point(3, 3)
        Me.DelBlkTog.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.DelBlkTog.Name = "DelBlkTog"
        Me.DelBlkTog.Size = New System.Drawing.Size(58, 17)
        Me.DelBlkTog.TabIndex = 24
        Me.DelBlkTog.Text = "Blocks"
        Me.DelBlkTog.UseVisualStyleBackColor = True
        '
        'DelBlkFld
        '
        Me.DelBlkFld.AcceptsReturn = True
        Me.DelBlkFld.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DelBlkFld.Location = New System.Drawing.Point(64, 3)
        Me.DelBlkFld.Multiline = True
        Me.DelBlkFld.Name = "DelBlkFld"
        Me.DelBlkFld.Size = New System.Drawing.Size(559, 144)
        Me.DelBlkFld.TabIndex = 36
        '
        '_Extract
        '
        Me._Extract.Controls.Add(Me.ExtractLayout0)
        Me._Extract.Location = New System.Drawing.Point(4, 25)
        Me._Extract.Name = "_Extract"
        Me._Extract.Size = New System.Drawing.Size(656, 319)
        Me._Extract.TabIndex = 3
        Me._Extract.Text = "Extract"
        Me._Extract.UseVisualStyleBackColor = True
        '
        'ExtractLayout0
        '
        Me.ExtractLayout0.AutoSize = True
        Me.ExtractLayout0.ColumnCount = 2
        Me.ExtractLayout0.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ExtractLayout0.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ExtractLayout0.Controls.Add(Me.ExtRes, 0, 1)
        Me.ExtractLayout0.Controls.Add(Me.ExtPrp, 1, 0)
        Me.ExtractLayout0.Controls.Add(Me.ExtObj, 0, 0)
        Me.ExtractLayout0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtractLayout0.Location = New System.Drawing.Point(0, 0)
        Me.ExtractLayout0.Name = "ExtractLayout0"
        Me.ExtractLayout0.RowCount = 2
        Me.ExtractLayout0.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 65.0!))
        Me.ExtractLayout0.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ExtractLayout0.Size = New System.Drawing.Size(656, 319)
        Me.ExtractLayout0.TabIndex = 61
        '
        'ExtRes
        '
        Me.ExtRes.AutoSize = True
        Me.ExtractLayout0.SetColumnSpan(Me.ExtRes, 2)
        Me.ExtRes.Controls.Add(Me.ExtractLayout1)
        Me.ExtRes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtRes.Location = New System.Drawing.Point(3, 68)
        Me.ExtRes.Name = "ExtRes"
        Me.ExtRes.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.ExtRes.Size = New System.Drawing.Size(650, 248)
        Me.ExtRes.TabIndex = 60
        Me.ExtRes.TabStop = False
        Me.ExtRes.Text = "Results"
        '
        'ExtractLayout1
        '
        Me.ExtractLayout1.AutoSize = True
        Me.ExtractLayout1.ColumnCount = 2
        Me.ExtractLayout1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ExtractLayout1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ExtractLayout1.Controls.Add(Me.ExtractResults, 0, 0)
        Me.ExtractLayout1.Controls.Add(Me.ExtractCopy, 1, 0)
        Me.ExtractLayout1.Controls.Add(Me.ExtractSave, 1, 1)
        Me.ExtractLayout1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtractLayout1.Location = New System.Drawing.Point(6, 16)
        Me.ExtractLayout1.Name = "ExtractLayout1"
        Me.ExtractLayout1.RowCount = 3
        Me.ExtractLayout1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ExtractLayout1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ExtractLayout1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ExtractLayout1.Size = New System.Drawing.Size(638, 226)
        Me.ExtractLayout1.TabIndex = 20
        '
        'ExtractResults
        '
        Me.ExtractResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtractResults.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExtractResults.Location = New System.Drawing.Point(3, 3)
        Me.ExtractResults.Name = "ExtractResults"
        Me.ExtractLayout1.SetRowSpan(Me.ExtractResults, 3)
        Me.ExtractResults.Size = New System.Drawing.Size(522, 220)
        Me.ExtractResults.TabIndex = 19
        Me.ExtractResults.Text = ""
        '
        'ExtractCopy
        '
        Me.ExtractCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExtractCopy.AutoSize = True
        Me.ExtractCopy.BackColor = System.Drawing.SystemColors.Control
        Me.ExtractCopy.Location = New System.Drawing.Point(531, 3)
        Me.ExtractCopy.Name = "ExtractCopy"
        Me.ExtractCopy.Size = New System.Drawing.Size(104, 23)
        Me.ExtractCopy.TabIndex = 17
        Me.ExtractCopy.Text = "Copy to Clipboard"
        Me.ExtractCopy.UseVisualStyleBackColor = True
        '
        'ExtractSave
        '
        Me.ExtractSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExtractSave.AutoSize = True
        Me.ExtractSave.BackColor = System.Drawing.SystemColors.Control
        Me.ExtractSave.Location = New System.Drawing.Point(531, 32)
        Me.ExtractSave.Name = "ExtractSave"
        Me.ExtractSave.Size = New System.Drawing.Size(104, 23)
        Me.ExtractSave.TabIndex = 18
        Me.ExtractSave.Text = "Save to File ..."
        Me.ExtractSave.UseVisualStyleBackColor = True
        '
        'ExtPrp
        '
        Me.ExtPrp.AutoSize = True
        Me.ExtPrp.BackColor = System.Drawing.SystemColors.Control
        Me.ExtPrp.Controls.Add(Me.TableLayoutPanel2)
        Me.ExtPrp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtPrp.Location = New System.Drawing.Point(331, 3)
        Me.ExtPrp.Name = "ExtPrp"
        Me.ExtPrp.Padding = New System.Windows.Forms.Padding(9, 3, 6, 6)
        Me.ExtPrp.Size = New System.Drawing.Size(322, 59)
        Me.ExtPrp.TabIndex = 59
        Me.ExtPrp.TabStop = False
        Me.ExtPrp.Text = "Extract Properties"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.Controls.Add(Me.ExtTit, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.ExtCus, 3, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.ExtSub, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.ExtLsb, 2, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.ExtCom, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.ExtKey, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.ExtAut, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.ExtRev, 3, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(9, 16)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(307, 37)
        Me.TableLayoutPanel2.TabIndex = 48
        '
        'ExtTit
        '
        Me.ExtTit.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ExtTit.AutoSize = True
        Me.ExtTit.BackColor = System.Drawing.SystemColors.Control
        Me.ExtTit.Location = New System.Drawing.Point(0, 0)
        Me.ExtTit.Margin = New System.Windows.Forms.Padding(0)
        Me.ExtTit.Name = "ExtTit"
        Me.ExtTit.Size = New System.Drawing.Size(46, 17)
        Me.ExtTit.TabIndex = 41
        Me.ExtTit.Text = "Title"
        Me.ExtTit.UseVisualStyleBackColor = True
        '
        'ExtCus
        '
        Me.ExtCus.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ExtCus.AutoSize = True
        Me.ExtCus.BackColor = System.Drawing.SystemColors.Control
        Me.ExtCus.Location = New System.Drawing.Point(223, 19)
        Me.ExtCus.Margin = New System.Windows.Forms.Padding(0)
        Me.ExtCus.Name = "ExtCus"
        Me.ExtCus.Size = New System.Drawing.Size(61, 17)
        Me.ExtCus.TabIndex = 40
        Me.ExtCus.Text = "Custom"
        Me.ExtCus.UseVisualStyleBackColor = True
        '
        'ExtSub
        '
        Me.ExtSub.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ExtSub.AutoSize = True
        Me.ExtSub.BackColor = System.Drawing.SystemColors.Control
        Me.ExtSub.Location = New System.Drawing.Point(0, 19)
        Me.ExtSub.Margin = New System.Windows.Forms.Padding(0)
        Me.ExtSub.Name = "ExtSub"
        Me.ExtSub.Size = New System.Drawing.Size(62, 17)
        Me.ExtSub.TabIndex = 42
        Me.ExtSub.Text = "Subject"
        Me.ExtSub.UseVisualStyleBackColor = True
        '
        'ExtLsb
        '
        Me.ExtLsb.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ExtLsb.AutoSize = True
        Me.ExtLsb.BackColor = System.Drawing.SystemColors.Control
        Me.ExtLsb.Location = New System.Drawing.Point(134, 19)
        Me.ExtLsb.Margin = New System.Windows.Forms.Padding(0)
        Me.ExtLsb.Name = "ExtLsb"
        Me.ExtLsb.Size = New System.Drawing.Size(89, 17)
        Me.ExtLsb.TabIndex = 46
        Me.ExtLsb.Text = "LastSavedBy"
        Me.ExtLsb.UseVisualStyleBackColor = True
        '
        'ExtCom
        '
        Me.ExtCom.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ExtCom.AutoSize = True
        Me.ExtCom.BackColor = System.Drawing.SystemColors.Control
        Me.ExtCom.Location = New System.Drawing.Point(134, 0)
        Me.ExtCom.Margin = New System.Windows.Forms.Padding(0)
        Me.ExtCom.Name = "ExtCom"
        Me.ExtCom.Size = New System.Drawing.Size(75, 17)
        Me.ExtCom.TabIndex = 45
        Me.ExtCom.Text = "Comments"
        Me.ExtCom.UseVisualStyleBackColor = True
        '
        'ExtKey
        '
        Me.ExtKey.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ExtKey.AutoSize = True
        Me.ExtKey.BackColor = System.Drawing.SystemColors.Control
        Me.ExtKey.Location = New System.Drawing.Point(62, 19)
        Me.ExtKey.Margin = New System.Windows.Forms.Padding(0)
        Me.ExtKey.Name = "ExtKey"
        Me.ExtKey.Size = New System.Drawing.Size(72, 17)
        Me.ExtKey.TabIndex = 44
        Me.ExtKey.Text = "Keywords"
        Me.ExtKey.UseVisualStyleBackColor = True
        '
        'ExtAut
        '
        Me.ExtAut.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ExtAut.AutoSize = True
        Me.ExtAut.BackColor = System.Drawing.SystemColors.Control
        Me.ExtAut.Location = New System.Drawing.Point(62, 0)
        Me.ExtAut.Margin = New System.Windows.Forms.Padding(0)
        Me.ExtAut.Name = "ExtAut"
        Me.ExtAut.Size = New System.Drawing.Size(57, 17)
        Me.ExtAut.TabIndex = 43
        Me.ExtAut.Text = "Author"
        Me.ExtAut.UseVisualStyleBackColor = True
        '
        'ExtRev
        '
        Me.ExtRev.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ExtRev.AutoSize = True
        Me.ExtRev.BackColor = System.Drawing.SystemColors.Control
        Me.ExtRev.Location = New System.Drawing.Point(223, 0)
        Me.ExtRev.Margin = New System.Windows.Forms.Padding(0)
        Me.ExtRev.Name = "ExtRev"
        Me.ExtRev.Size = New System.Drawing.Size(67, 17)
        Me.ExtRev.TabIndex = 47
        Me.ExtRev.Text = "Revision"
        Me.ExtRev.UseVisualStyleBackColor = True
        '
        'ExtObj
        '
        Me.ExtObj.AutoSize = True
        Me.ExtObj.BackColor = System.Drawing.SystemColors.Control
        Me.ExtObj.Controls.Add(Me.TableLayoutPanel1)
        Me.ExtObj.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtObj.Location = New System.Drawing.Point(3, 3)
        Me.ExtObj.Name = "ExtObj"
        Me.ExtObj.Padding = New System.Windows.Forms.Padding(9, 3, 6, 6)
        Me.ExtObj.Size = New System.Drawing.Size(322, 59)
        Me.ExtObj.TabIndex = 58
        Me.ExtObj.TabStop = False
        Me.ExtObj.Text = "Extract Objects"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.ExtTxt, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ExtTbl, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ExtMtx, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ExtLea, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ExtDim, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ExtAtt, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ExtMle, 3, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(9, 16)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(307, 37)
        Me.TableLayoutPanel1.TabIndex = 32
        '
        'ExtTxt
        '
        Me.ExtTxt.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ExtTxt.AutoSize = True
        Me.ExtTxt.BackColor = System.Drawing.SystemColors.Control
        Me.ExtTxt.Location = New System.Drawing.Point(0, 0)
        Me.ExtTxt.Margin = New System.Windows.Forms.Padding(0)
        Me.ExtTxt.Name = "ExtTxt"
        Me.ExtTxt.Size = New System.Drawing.Size(47, 17)
        Me.ExtTxt.TabIndex = 24
        Me.ExtTxt.Text = "Text"
        Me.ExtTxt.UseVisualStyleBackColor = True
        '
        'ExtTbl
        '
        Me.ExtTbl.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ExtTbl.AutoSize = True
        Me.ExtTbl.BackColor = System.Drawing.SystemColors.Control
        Me.ExtTbl.Location = New System.Drawing.Point(127, 19)
        Me.ExtTbl.Margin = New System.Windows.Forms.Padding(0)
        Me.ExtTbl.Name = "ExtTbl"
        Me.ExtTbl.Size = New System.Drawing.Size(53, 17)
        Me.ExtTbl.TabIndex = 31
        Me.ExtTbl.Text = "Table"
        Me.ExtTbl.UseVisualStyleBackColor = True
        '
        'ExtMtx
        '
        Me.ExtMtx.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ExtMtx.AutoSize = True
        Me.ExtMtx.BackColor = System.Drawing.SystemColors.Control
        Me.ExtMtx.Location = New System.Drawing.Point(0, 19)
        Me.ExtMtx.Margin = New System.Windows.Forms.Padding(0)
        Me.ExtMtx.Name = "ExtMtx"
        Me.ExtMtx.Size = New System.Drawing.Size(52, 17)
        Me.ExtMtx.TabIndex = 27
        Me.ExtMtx.Text = "Mtext"
        Me.ExtMtx.UseVisualStyleBackColor = True
        '
        'ExtLea
        '
        Me.ExtLea.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ExtLea.AutoSize = True
        Me.ExtLea.BackColor = System.Drawing.SystemColors.Control
        Me.ExtLea.Location = New System.Drawing.Point(127, 0)
        Me.ExtLea.Margin = New System.Windows.Forms.Padding(0)
        Me.ExtLea.Name = "ExtLea"
        Me.ExtLea.Size = New System.Drawing.Size(59, 17)
        Me.ExtLea.TabIndex = 28
        Me.ExtLea.Text = "Leader"
        Me.ExtLea.UseVisualStyleBackColor = True
        '
        'ExtDim
        '
        Me.ExtDim.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ExtDim.AutoSize = True
        Me.ExtDim.BackColor = System.Drawing.SystemColors.Control
        Me.ExtDim.Location = New System.Drawing.Point(52, 19)
        Me.ExtDim.Margin = New System.Windows.Forms.Padding(0)
        Me.ExtDim.Name = "ExtDim"
        Me.ExtDim.Size = New System.Drawing.Size(75, 17)
        Me.ExtDim.TabIndex = 25
        Me.ExtDim.Text = "Dimension"
        Me.ExtDim.UseVisualStyleBackColor = True
        '
        'ExtAtt
        '
        Me.ExtAtt.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ExtAtt.AutoSize = True
        Me.ExtAtt.BackColor = System.Drawing.SystemColors.Control
        Me.ExtAtt.Location = New System.Drawing.Point(52, 0)
        Me.ExtAtt.Margin = New System.Windows.Forms.Padding(0)
        Me.ExtAtt.Name = "ExtAtt"
        Me.ExtAtt.Size = New System.Drawing.Size(65, 17)
        Me.ExtAtt.TabIndex = 26
        Me.ExtAtt.Text = "Attribute"
        Me.ExtAtt.UseVisualStyleBackColor = True
        '
        'ExtMle
        '
        Me.ExtMle.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ExtMle.AutoSize = True
        Me.ExtMle.BackColor = System.Drawing.SystemColors.Control
        Me.ExtMle.Location = New System.Drawing.Point(186, 0)
        Me.ExtMle.Margin = New System.Windows.Forms.Padding(0)
        Me.ExtMle.Name = "ExtMle"
        Me.ExtMle.Size = New System.Drawing.Size(68, 17)
        Me.ExtMle.TabIndex = 32
        Me.ExtMle.Text = "MLeader"
        Me.ExtMle.UseVisualStyleBackColor = True
        '
        '_Layer
        '
        Me._Layer.Controls.Add(Me.LayerLayout)
        Me._Layer.Location = New System.Drawing.Point(4, 25)
        Me._Layer.Name = "_Layer"
        Me._Layer.Size = New System.Drawing.Size(656, 319)
        Me._Layer.TabIndex = 10
        Me._Layer.Text = "Layer"
        Me._Layer.UseVisualStyleBackColor = True
        '
        'LayerLayout
        '
        Me.LayerLayout.ColumnCount = 6
        Me.LayerLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.LayerLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.LayerLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.LayerLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.LayerLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.LayerLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.LayerLayout.Controls.Add(Me.LayerRowAdd, 0, 1)
        Me.LayerLayout.Controls.Add(Me.LayerPrcGrd, 0, 0)
        Me.LayerLayout.Controls.Add(Me.LayerFilSav, 4, 1)
        Me.LayerLayout.Controls.Add(Me.LayerRowDel, 1, 1)
        Me.LayerLayout.Controls.Add(Me.LayerDatSel, 2, 1)
        Me.LayerLayout.Controls.Add(Me.LayerFilLod, 3, 1)
        Me.LayerLayout.Controls.Add(Me.LayerDatClr, 5, 1)
        Me.LayerLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayerLayout.Location = New System.Drawing.Point(0, 0)
        Me.LayerLayout.Name = "LayerLayout"
        Me.LayerLayout.RowCount = 2
        Me.LayerLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LayerLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayerLayout.Size = New System.Drawing.Size(656, 319)
        Me.LayerLayout.TabIndex = 1
        '
        'LayerRowAdd
        '
        Me.LayerRowAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayerRowAdd.Location = New System.Drawing.Point(3, 293)
        Me.LayerRowAdd.Name = "LayerRowAdd"
        Me.LayerRowAdd.Size = New System.Drawing.Size(103, 23)
        Me.LayerRowAdd.TabIndex = 3
        Me.LayerRowAdd.Text = "Add"
        Me.LayerRowAdd.UseVisualStyleBackColor = True
        '
        'LayerPrcGrd
        '
        Me.LayerPrcGrd.AllowUserToAddRows = False
        Me.LayerPrcGrd.AllowUserToDeleteRows = False
        Me.LayerPrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle26.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle26.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle26.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle26.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle26.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle26.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LayerPrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle26
        Me.LayerPrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LayerPrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me._On, Me._Freeze, Me._Lock, Me._Color, Me._Linetype, Me._Lineweight, Me._PlotStyle, Me._Plot, Me._Desc})
        Me.LayerLayout.SetColumnSpan(Me.LayerPrcGrd, 6)
        DataGridViewCellStyle105.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle105.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle105.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle105.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle105.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle105.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle105.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.LayerPrcGrd.DefaultCellStyle = DataGridViewCellStyle105
        Me.LayerPrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayerPrcGrd.Location = New System.Drawing.Point(3, 3)
        Me.LayerPrcGrd.Name = "LayerPrcGrd"
        Me.LayerPrcGrd.RowHeadersVisible = False
        Me.LayerPrcGrd.Size = New System.Drawing.Size(650, 284)
        Me.LayerPrcGrd.TabIndex = 2
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn2.HeaderText = "Old Name"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn2.Width = 78
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn3.HeaderText = "New Name"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 83
        '
        '_On
        '
        Me._On.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._On.HeaderText = "On"
        Me._On.Name = "_On"
        Me._On.Width = 46
        '
        '_Freeze
        '
        Me._Freeze.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Freeze.HeaderText = "Freeze"
        Me._Freeze.Name = "_Freeze"
        Me._Freeze.Width = 65
        '
        '_Lock
        '
        Me._Lock.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Lock.HeaderText = "Lock"
        Me._Lock.Name = "_Lock"
        Me._Lock.Width = 53
        '
        '_Color
        '
        Me._Color.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Color.HeaderText = "Color"
        Me._Color.Name = "_Color"
        Me._Color.Width = 57
        '
        '_Linetype
        '
        Me._Linetype.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Linetype.HeaderText = "Linetype"
        Me._Linetype.Name = "_Linetype"
        Me._Linetype.Width = 73
        '
        '_Lineweight
        '
        Me._Lineweight.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Lineweight.HeaderText = "Lineweight"
        Me._Lineweight.Name = "_Lineweight"
        Me._Lineweight.Width = 83
        '
        '_PlotStyle
        '
        Me._PlotStyle.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._PlotStyle.HeaderText = "PlotStyle"
        Me._PlotStyle.Name = "_PlotStyle"
        Me._PlotStyle.Width = 74
        '
        '_Plot
        '
        Me._Plot.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Plot.HeaderText = "Plot"
        Me._Plot.Name = "_Plot"
        Me._Plot.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me._Plot.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me._Plot.Width = 31
        '
        '_Desc
        '
        Me._Desc.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me._Desc.HeaderText = "Description"
        Me._Desc.Name = "_Desc"
        Me._Desc.Width = 85
        '
        'LayerFilSav
        '
        Me.LayerFilSav.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayerFilSav.Location = New System.Drawing.Point(439, 293)
        Me.LayerFilSav.Name = "LayerFilSav"
        Me.LayerFilSav.Size = New System.Drawing.Size(103, 23)
        Me.LayerFilSav.TabIndex = 7
        Me.LayerFilSav.Text = "Save ..."
        Me.LayerFilSav.UseVisualStyleBackColor = True
        '
        'LayerRowDel
        '
        Me.LayerRowDel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayerRowDel.Location = New System.Drawing.Point(112, 293)
        Me.LayerRowDel.Name = "LayerRowDel"
        Me.LayerRowDel.Size = New System.Drawing.Size(103, 23)
        Me.LayerRowDel.TabIndex = 9
        Me.LayerRowDel.Text = "Delete"
        Me.LayerRowDel.UseVisualStyleBackColor = True
        '
        'LayerDatSel
        '
        Me.LayerDatSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayerDatSel.Location = New System.Drawing.Point(221, 293)
        Me.LayerDatSel.Name = "LayerDatSel"
        Me.LayerDatSel.Size = New System.Drawing.Size(103, 23)
        Me.LayerDatSel.TabIndex = 4
        Me.LayerDatSel.Text = "Select ..."
        Me.LayerDatSel.UseVisualStyleBackColor = True
        '
        'LayerFilLod
        '
        Me.LayerFilLod.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayerFilLod.Location = New System.Drawing.Point(330, 293)
        Me.LayerFilLod.Name = "LayerFilLod"
        Me.LayerFilLod.Size = New System.Drawing.Size(103, 23)
        Me.LayerFilLod.TabIndex = 8
        Me.LayerFilLod.Text = "Load ..."
        Me.LayerFilLod.UseVisualStyleBackColor = True
        '
        'LayerDatClr
        '
        Me.LayerDatClr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayerDatClr.Location = New System.Drawing.Point(548, 293)
        Me.LayerDatClr.Name = "LayerDatClr"
        Me.LayerDatClr.Size = New System.Drawing.Size(105, 23)
        Me.LayerDatClr.TabIndex = 5
        Me.LayerDatClr.Text = "Clear"
        Me.LayerDatClr.UseVisualStyleBackColor = True
        '
        '_PropSet
        '
        Me._PropSet.Controls.Add(Me.PrpLyo)
        Me._PropSet.Location = New System.Drawing.Point(4, 25)
        Me._PropSet.Name = "_PropSet"
        Me._PropSet.Size = New System.Drawing.Size(656, 319)
        Me._PropSet.TabIndex = 14
        Me._PropSet.Text = "PropSet"
        Me._PropSet.UseVisualStyleBackColor = True
        '
        'PrpLyo
        '
        Me.PrpLyo.ColumnCount = 4
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrpLyo.Controls.Add(Me.PrpGrd, 3, 0)
        Me.PrpLyo.Controls.Add(Me.PrpFL8, 2, 7)
        Me.PrpLyo.Controls.Add(Me.PrpFL7, 2, 6)
        Me.PrpLyo.Controls.Add(Me.PrpFL6, 2, 5)
        Me.PrpLyo.Controls.Add(Me.PrpRev, 1, 7)
        Me.PrpLyo.Controls.Add(Me.PrpFL5, 2, 4)
        Me.PrpLyo.Controls.Add(Me.PrpLsb, 1, 6)
        Me.PrpLyo.Controls.Add(Me.PrpHlb, 1, 5)
        Me.PrpLyo.Controls.Add(Me.PrpFL4, 2, 3)
        Me.PrpLyo.Controls.Add(Me.PrpFL3, 2, 2)
        Me.PrpLyo.Controls.Add(Me.PrpFL2, 2, 1)
        Me.PrpLyo.Controls.Add(Me.PrpTit, 1, 0)
        Me.PrpLyo.Controls.Add(Me.PrpCom, 1, 4)
        Me.PrpLyo.Controls.Add(Me.PrpFL1, 2, 0)
        Me.PrpLyo.Controls.Add(Me.PrpSub, 1, 1)
        Me.PrpLyo.Controls.Add(Me.PrpAut, 1, 2)
        Me.PrpLyo.Controls.Add(Me.PrpKey, 1, 3)
        Me.PrpLyo.Controls.Add(Me.PrpBar, 0, 0)
        Me.PrpLyo.Controls.Add(Me.PrpDat, 1, 8)
        Me.PrpLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpLyo.Location = New System.Drawing.Point(0, 0)
        Me.PrpLyo.Name = "PrpLyo"
        Me.PrpLyo.RowCount = 9
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrpLyo.Size = New System.Drawing.Size(656, 319)
        Me.PrpLyo.TabIndex = 19
        '
        'PrpGrd
        '
        Me.PrpGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle29.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle29.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle29.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle29.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle29.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle29.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrpGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle29
        Me.PrpGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrpGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PrpNam, Me.PrpVal})
        DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle28.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle28.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle28.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle28.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle28.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle28.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrpGrd.DefaultCellStyle = DataGridViewCellStyle28
        Me.PrpGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpGrd.Location = New System.Drawing.Point(334, 3)
        Me.PrpGrd.Name = "PrpGrd"
        Me.PrpGrd.RowHeadersWidth = 24
        Me.PrpLyo.SetRowSpan(Me.PrpGrd, 8)
        Me.PrpGrd.Size = New System.Drawing.Size(319, 216)
        Me.PrpGrd.TabIndex = 40
        '
        'PrpNam
        '
        Me.PrpNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PrpNam.HeaderText = "Name"
        Me.PrpNam.Name = "PrpNam"
        Me.PrpNam.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrpNam.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'PrpVal
        '
        Me.PrpVal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PrpVal.HeaderText = "Value"
        Me.PrpVal.Name = "PrpVal"
        '
        'PrpFL8
        '
        Me.PrpFL8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpFL8.Location = New System.Drawing.Point(134, 199)
        Me.PrpFL8.Name = "PrpFL8"
        Me.PrpFL8.Size = New System.Drawing.Size(194, 20)
        Me.PrpFL8.TabIndex = 25
        '
        'PrpFL7
        '
        Me.PrpFL7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpFL7.Location = New System.Drawing.Point(134, 173)
        Me.PrpFL7.Name = "PrpFL7"
        Me.PrpFL7.Size = New System.Drawing.Size(194, 20)
        Me.PrpFL7.TabIndex = 24
        '
        'PrpFL6
        '
        Me.PrpFL6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpFL6.Location = New System.Drawing.Point(134, 147)
        Me.PrpFL6.Name = "PrpFL6"
        Me.PrpFL6.Size = New System.Drawing.Size(194, 20)
        Me.PrpFL6.TabIndex = 23
        '
        'PrpRev
        '
        Me.PrpRev.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PrpRev.Location = New System.Drawing.Point(29, 198)
        Me.PrpRev.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PrpRev.Name = "PrpRev"
        Me.PrpRev.Size = New System.Drawing.Size(99, 20)
        Me.PrpRev.TabIndex = 15
        Me.PrpRev.Text = "Revision"
        Me.PrpRev.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PrpRev.UseVisualStyleBackColor = True
        '
        'PrpFL5
        '
        Me.PrpFL5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpFL5.Location = New System.Drawing.Point(134, 107)
        Me.PrpFL5.Multiline = True
        Me.PrpFL5.Name = "PrpFL5"
        Me.PrpFL5.Size = New System.Drawing.Size(194, 34)
        Me.PrpFL5.TabIndex = 22
        '
        'PrpLsb
        '
        Me.PrpLsb.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PrpLsb.Location = New System.Drawing.Point(29, 172)
        Me.PrpLsb.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PrpLsb.Name = "PrpLsb"
        Me.PrpLsb.Size = New System.Drawing.Size(99, 20)
        Me.PrpLsb.TabIndex = 14
        Me.PrpLsb.Text = "Last Saved By"
        Me.PrpLsb.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PrpLsb.UseVisualStyleBackColor = True
        '
        'PrpHlb
        '
        Me.PrpHlb.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PrpHlb.Location = New System.Drawing.Point(29, 146)
        Me.PrpHlb.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PrpHlb.Name = "PrpHlb"
        Me.PrpHlb.Size = New System.Drawing.Size(99, 20)
        Me.PrpHlb.TabIndex = 12
        Me.PrpHlb.Text = "Hyperlink Base"
        Me.PrpHlb.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PrpHlb.UseVisualStyleBackColor = True
        '
        'PrpFL4
        '
        Me.PrpFL4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpFL4.Location = New System.Drawing.Point(134, 81)
        Me.PrpFL4.Name = "PrpFL4"
        Me.PrpFL4.Size = New System.Drawing.Size(194, 20)
        Me.PrpFL4.TabIndex = 21
        '
        'PrpFL3
        '
        Me.PrpFL3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpFL3.Location = New System.Drawing.Point(134, 55)
        Me.PrpFL3.Name = "PrpFL3"
        Me.PrpFL3.Size = New System.Drawing.Size(194, 20)
        Me.PrpFL3.TabIndex = 20
        '
        'PrpFL2
        '
        Me.PrpFL2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpFL2.Location = New System.Drawing.Point(134, 29)
        Me.PrpFL2.Name = "PrpFL2"
        Me.PrpFL2.Size = New System.Drawing.Size(194, 20)
        Me.PrpFL2.TabIndex = 19
        '
        'PrpTit
        '
        Me.PrpTit.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PrpTit.Location = New System.Drawing.Point(29, 2)
        Me.PrpTit.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PrpTit.Name = "PrpTit"
        Me.PrpTit.Size = New System.Drawing.Size(99, 20)
        Me.PrpTit.TabIndex = 17
        Me.PrpTit.Text = "Title"
        Me.PrpTit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PrpTit.UseVisualStyleBackColor = True
        '
        'PrpCom
        '
        Me.PrpCom.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PrpCom.Location = New System.Drawing.Point(29, 106)
        Me.PrpCom.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PrpCom.Name = "PrpCom"
        Me.PrpCom.Size = New System.Drawing.Size(99, 20)
        Me.PrpCom.TabIndex = 10
        Me.PrpCom.Text = "Comments"
        Me.PrpCom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PrpCom.UseVisualStyleBackColor = True
        '
        'PrpFL1
        '
        Me.PrpFL1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpFL1.Location = New System.Drawing.Point(134, 3)
        Me.PrpFL1.Name = "PrpFL1"
        Me.PrpFL1.Size = New System.Drawing.Size(194, 20)
        Me.PrpFL1.TabIndex = 18
        '
        'PrpSub
        '
        Me.PrpSub.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PrpSub.Location = New System.Drawing.Point(29, 28)
        Me.PrpSub.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PrpSub.Name = "PrpSub"
        Me.PrpSub.Size = New System.Drawing.Size(99, 20)
        Me.PrpSub.TabIndex = 16
        Me.PrpSub.Text = "Subject"
        Me.PrpSub.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PrpSub.UseVisualStyleBackColor = True
        '
        'PrpAut
        '
        Me.PrpAut.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PrpAut.Location = New System.Drawing.Point(29, 54)
        Me.PrpAut.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PrpAut.Name = "PrpAut"
        Me.PrpAut.Size = New System.Drawing.Size(99, 20)
        Me.PrpAut.TabIndex = 9
        Me.PrpAut.Text = "Author"
        Me.PrpAut.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PrpAut.UseVisualStyleBackColor = True
        '
        'PrpKey
        '
        Me.PrpKey.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PrpKey.Location = New System.Drawing.Point(29, 80)
        Me.PrpKey.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PrpKey.Name = "PrpKey"
        Me.PrpKey.Size = New System.Drawing.Size(99, 20)
        Me.PrpKey.TabIndex = 13
        Me.PrpKey.Text = "Keywords"
        Me.PrpKey.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PrpKey.UseVisualStyleBackColor = True
        '
        'PrpBar
        '
        Me.PrpBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.PrpBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrpAcq, Me.PrpClp})
        Me.PrpBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.PrpBar.Location = New System.Drawing.Point(0, 0)
        Me.PrpBar.Name = "PrpBar"
        Me.PrpLyo.SetRowSpan(Me.PrpBar, 2)
        Me.PrpBar.Size = New System.Drawing.Size(26, 52)
        Me.PrpBar.TabIndex = 99
        '
        'PrpAcq
        '
        Me.PrpAcq.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrpAcq.Image = CType(resources.GetObject("PrpAcq.Image"), System.Drawing.Image)
        Me.PrpAcq.ImageTransparentColor = System.Drawing.Color.White
        Me.PrpAcq.Name = "PrpAcq"
        Me.PrpAcq.Size = New System.Drawing.Size(24, 20)
        Me.PrpAcq.Text = "Acquire from Drawing"
        '
        'PrpClp
        '
        Me.PrpClp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrpClp.Image = CType(resources.GetObject("PrpClp.Image"), System.Drawing.Image)
        Me.PrpClp.ImageTransparentColor = System.Drawing.Color.White
        Me.PrpClp.Name = "PrpClp"
        Me.PrpClp.Size = New System.Drawing.Size(24, 20)
        Me.PrpClp.Text = "Acquire from Clipboard"
        '
        'PrpDat
        '
        Me.PrpDat.AllowUserToAddRows = False
        Me.PrpDat.AllowUserToDeleteRows = False
        Me.PrpDat.AllowUserToResizeRows = False
        Me.PrpDat.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle58.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle58.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle58.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle58.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle58.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle58.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle58.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrpDat.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle58
        Me.PrpDat.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrpLyo.SetColumnSpan(Me.PrpDat, 3)
        DataGridViewCellStyle30.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle30.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle30.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle30.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle30.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle30.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle30.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrpDat.DefaultCellStyle = DataGridViewCellStyle30
        Me.PrpDat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpDat.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.PrpDat.Location = New System.Drawing.Point(29, 225)
        Me.PrpDat.Name = "PrpDat"
        Me.PrpDat.RowHeadersWidth = 24
        Me.PrpDat.RowTemplate.Height = 20
        Me.PrpDat.Size = New System.Drawing.Size(624, 91)
        Me.PrpDat.TabIndex = 100
        '
        '_Purge
        '
        Me._Purge.Controls.Add(Me.GroupBox3)
        Me._Purge.Controls.Add(Me.GroupBox6)
        Me._Purge.Controls.Add(Me.Frame8)
        Me._Purge.Location = New System.Drawing.Point(4, 25)
        Me._Purge.Name = "_Purge"
        Me._Purge.Size = New System.Drawing.Size(656, 319)
        Me._Purge.TabIndex = 2
        Me._Purge.Text = "Purge"
        Me._Purge.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox3.Controls.Add(Me.PurTbl)
        Me.GroupBox3.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(549, 316)
        Me.GroupBox3.TabIndex = 44
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Tables"
        '
        'PurTbl
        '
        Me.PurTbl.ColumnCount = 5
        Me.PurTbl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PurTbl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PurTbl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PurTbl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PurTbl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PurTbl.Controls.Add(Me.DicPan, 1, 1)
        Me.PurTbl.Controls.Add(Me.PurSty, 4, 0)
        Me.PurTbl.Controls.Add(Me.PurDot, 2, 0)
        Me.PurTbl.Controls.Add(Me.PurDic, 1, 0)
        Me.PurTbl.Controls.Add(Me.PurAnn, 0, 0)
        Me.PurTbl.Controls.Add(Me.PurUcs, 4, 1)
        Me.PurTbl.Controls.Add(Me.PurGrp, 2, 2)
        Me.PurTbl.Controls.Add(Me.PurVue, 4, 2)
        Me.PurTbl.Controls.Add(Me.PurDim, 2, 1)
        Me.PurTbl.Controls.Add(Me.PurLay, 3, 0)
        Me.PurTbl.Controls.Add(Me.PurAid, 0, 1)
        Me.PurTbl.Controls.Add(Me.PurBlk, 0, 2)
        Me.PurTbl.Controls.Add(Me.PurLtp, 3, 1)
        Me.PurTbl.Controls.Add(Me.PurPcf, 3, 2)
        Me.PurTbl.Controls.Add(Me.PurDep, 0, 4)
        Me.PurTbl.Controls.Add(Me.GrpPan, 2, 3)
        Me.PurTbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PurTbl.Location = New System.Drawing.Point(3, 16)
        Me.PurTbl.Name = "PurTbl"
        Me.PurTbl.RowCount = 5
        Me.PurTbl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PurTbl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PurTbl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PurTbl.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PurTbl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PurTbl.Size = New System.Drawing.Size(543, 297)
        Me.PurTbl.TabIndex = 32
        '
        'DicPan
        '
        Me.DicPan.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DicPan.Controls.Add(Me.DicLyo)
        Me.DicPan.Location = New System.Drawing.Point(113, 26)
        Me.DicPan.Margin = New System.Windows.Forms.Padding(21, 3, 3, 3)
        Me.DicPan.Name = "DicPan"
        Me.PurTbl.SetRowSpan(Me.DicPan, 3)
        Me.DicPan.Size = New System.Drawing.Size(175, 245)
        Me.DicPan.TabIndex = 35
        '
        'DicLyo
        '
        Me.DicLyo.ColumnCount = 3
        Me.DicLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.DicLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DicLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DicLyo.Controls.Add(Me.PurExc, 2, 5)
        Me.DicLyo.Controls.Add(Me.PurAll, 0, 0)
        Me.DicLyo.Controls.Add(Me.PurSpc, 0, 1)
        Me.DicLyo.Controls.Add(Me.PurInc, 2, 3)
        Me.DicLyo.Controls.Add(Me.Label1, 1, 3)
        Me.DicLyo.Controls.Add(Me.Label2, 1, 5)
        Me.DicLyo.Location = New System.Drawing.Point(0, 0)
        Me.DicLyo.Name = "DicLyo"
        Me.DicLyo.RowCount = 6
        Me.DicLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DicLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DicLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DicLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.DicLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DicLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.DicLyo.Size = New System.Drawing.Size(151, 243)
        Me.DicLyo.TabIndex = 29
        '
        'PurExc
        '
        Me.PurExc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PurExc.Location = New System.Drawing.Point(73, 145)
        Me.PurExc.Multiline = True
        Me.PurExc.Name = "PurExc"
        Me.PurExc.Size = New System.Drawing.Size(75, 95)
        Me.PurExc.TabIndex = 37
        '
        'PurAll
        '
        Me.PurAll.AutoSize = True
        Me.DicLyo.SetColumnSpan(Me.PurAll, 3)
        Me.PurAll.Location = New System.Drawing.Point(3, 1)
        Me.PurAll.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.PurAll.Name = "PurAll"
        Me.PurAll.Size = New System.Drawing.Size(36, 17)
        Me.PurAll.TabIndex = 27
        Me.PurAll.Text = "All"
        Me.PurAll.UseVisualStyleBackColor = True
        '
        'PurSpc
        '
        Me.PurSpc.AutoSize = True
        Me.PurSpc.Checked = True
        Me.DicLyo.SetColumnSpan(Me.PurSpc, 3)
        Me.PurSpc.Location = New System.Drawing.Point(3, 21)
        Me.PurSpc.Margin = New System.Windows.Forms.Padding(3, 2, 0, 3)
        Me.PurSpc.Name = "PurSpc"
        Me.PurSpc.Size = New System.Drawing.Size(69, 17)
        Me.PurSpc.TabIndex = 28
        Me.PurSpc.TabStop = True
        Me.PurSpc.Text = "Specified"
        Me.PurSpc.UseVisualStyleBackColor = True
        '
        'PurInc
        '
        Me.PurInc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PurInc.Location = New System.Drawing.Point(73, 44)
        Me.PurInc.Multiline = True
        Me.PurInc.Name = "PurInc"
        Me.PurInc.Size = New System.Drawing.Size(75, 95)
        Me.PurInc.TabIndex = 36
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 44)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "Include:"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 145)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 13)
        Me.Label2.TabIndex = 40
        Me.Label2.Text = "Exclude:"
        '
        'PurSty
        '
        Me.PurSty.AutoSize = True
        Me.PurSty.BackColor = System.Drawing.SystemColors.Control
        Me.PurSty.Location = New System.Drawing.Point(465, 3)
        Me.PurSty.Name = "PurSty"
        Me.PurSty.Size = New System.Drawing.Size(75, 17)
        Me.PurSty.TabIndex = 10
        Me.PurSty.Text = "TextStyles"
        Me.PurSty.UseVisualStyleBackColor = True
        '
        'PurDot
        '
        Me.PurDot.AutoSize = True
        Me.PurDot.BackColor = System.Drawing.SystemColors.Control
        Me.PurDot.Location = New System.Drawing.Point(294, 3)
        Me.PurDot.Name = "PurDot"
        Me.PurDot.Size = New System.Drawing.Size(77, 17)
        Me.PurDot.TabIndex = 30
        Me.PurDot.Text = "DrawOrder"
        Me.PurDot.UseVisualStyleBackColor = True
        '
        'PurDic
        '
        Me.PurDic.AutoSize = True
        Me.PurDic.BackColor = System.Drawing.SystemColors.Control
        Me.PurDic.Location = New System.Drawing.Point(95, 3)
        Me.PurDic.Name = "PurDic"
        Me.PurDic.Size = New System.Drawing.Size(81, 17)
        Me.PurDic.TabIndex = 26
        Me.PurDic.Text = "Dictionaries"
        Me.PurDic.UseVisualStyleBackColor = True
        '
        'PurAnn
        '
        Me.PurAnn.AutoSize = True
        Me.PurAnn.BackColor = System.Drawing.SystemColors.Control
        Me.PurAnn.Location = New System.Drawing.Point(3, 3)
        Me.PurAnn.Name = "PurAnn"
        Me.PurAnn.Size = New System.Drawing.Size(86, 17)
        Me.PurAnn.TabIndex = 31
        Me.PurAnn.Text = "Anno Scales"
        Me.PurAnn.UseVisualStyleBackColor = True
        '
        'PurUcs
        '
        Me.PurUcs.AutoSize = True
        Me.PurUcs.BackColor = System.Drawing.SystemColors.Control
        Me.PurUcs.Location = New System.Drawing.Point(465, 26)
        Me.PurUcs.Name = "PurUcs"
        Me.PurUcs.Size = New System.Drawing.Size(53, 17)
        Me.PurUcs.TabIndex = 11
        Me.PurUcs.Text = "UCSs"
        Me.PurUcs.UseVisualStyleBackColor = True
        '
        'PurGrp
        '
        Me.PurGrp.AutoSize = True
        Me.PurGrp.BackColor = System.Drawing.SystemColors.Control
        Me.PurGrp.Location = New System.Drawing.Point(294, 49)
        Me.PurGrp.Name = "PurGrp"
        Me.PurGrp.Size = New System.Drawing.Size(60, 17)
        Me.PurGrp.TabIndex = 4
        Me.PurGrp.Text = "Groups"
        Me.PurGrp.UseVisualStyleBackColor = True
        '
        'PurVue
        '
        Me.PurVue.AutoSize = True
        Me.PurVue.BackColor = System.Drawing.SystemColors.Control
        Me.PurVue.Location = New System.Drawing.Point(465, 49)
        Me.PurVue.Name = "PurVue"
        Me.PurVue.Size = New System.Drawing.Size(54, 17)
        Me.PurVue.TabIndex = 12
        Me.PurVue.Text = "Views"
        Me.PurVue.UseVisualStyleBackColor = True
        '
        'PurDim
        '
        Me.PurDim.AutoSize = True
        Me.PurDim.BackColor = System.Drawing.SystemColors.Control
        Me.PurDim.Location = New System.Drawing.Point(294, 26)
        Me.PurDim.Name = "PurDim"
        Me.PurDim.Size = New System.Drawing.Size(72, 17)
        Me.PurDim.TabIndex = 25
        Me.PurDim.Text = "DimStyles"
        Me.PurDim.UseVisualStyleBackColor = True
        '
        'PurLay
        '
        Me.PurLay.AutoSize = True
        Me.PurLay.BackColor = System.Drawing.SystemColors.Control
        Me.PurLay.Location = New System.Drawing.Point(377, 3)
        Me.PurLay.Name = "PurLay"
        Me.PurLay.Size = New System.Drawing.Size(57, 17)
        Me.PurLay.TabIndex = 23
        Me.PurLay.Text = "Layers"
        Me.PurLay.UseVisualStyleBackColor = True
        '
        'PurAid
        '
        Me.PurAid.AutoSize = True
        Me.PurAid.BackColor = System.Drawing.SystemColors.Control
        Me.PurAid.Location = New System.Drawing.Point(3, 26)
        Me.PurAid.Name = "PurAid"
        Me.PurAid.Size = New System.Drawing.Size(61, 17)
        Me.PurAid.TabIndex = 20
        Me.PurAid.Text = "AppIDs"
        Me.PurAid.UseVisualStyleBackColor = True
        '
        'PurBlk
        '
        Me.PurBlk.AutoSize = True
        Me.PurBlk.BackColor = System.Drawing.SystemColors.Control
        Me.PurBlk.Location = New System.Drawing.Point(3, 49)
        Me.PurBlk.Name = "PurBlk"
        Me.PurBlk.Size = New System.Drawing.Size(58, 17)
        Me.PurBlk.TabIndex = 24
        Me.PurBlk.Text = "Blocks"
        Me.PurBlk.UseVisualStyleBackColor = True
        '
        'PurLtp
        '
        Me.PurLtp.AutoSize = True
        Me.PurLtp.BackColor = System.Drawing.SystemColors.Control
        Me.PurLtp.Location = New System.Drawing.Point(377, 26)
        Me.PurLtp.Name = "PurLtp"
        Me.PurLtp.Size = New System.Drawing.Size(71, 17)
        Me.PurLtp.TabIndex = 8
        Me.PurLtp.Text = "Linetypes"
        Me.PurLtp.UseVisualStyleBackColor = True
        '
        'PurPcf
        '
        Me.PurPcf.AutoSize = True
        Me.PurPcf.BackColor = System.Drawing.SystemColors.Control
        Me.PurPcf.Location = New System.Drawing.Point(377, 49)
        Me.PurPcf.Name = "PurPcf"
        Me.PurPcf.Size = New System.Drawing.Size(82, 17)
        Me.PurPcf.TabIndex = 9
        Me.PurPcf.Text = "Plot Configs"
        Me.PurPcf.UseVisualStyleBackColor = True
        '
        'PurDep
        '
        Me.PurDep.AutoSize = True
        Me.PurDep.BackColor = System.Drawing.SystemColors.Control
        Me.PurTbl.SetColumnSpan(Me.PurDep, 5)
        Me.PurDep.Location = New System.Drawing.Point(3, 277)
        Me.PurDep.Name = "PurDep"
        Me.PurDep.Size = New System.Drawing.Size(181, 17)
        Me.PurDep.TabIndex = 29
        Me.PurDep.Text = "Process Xref Dependent Objects"
        Me.PurDep.UseVisualStyleBackColor = True
        '
        'GrpPan
        '
        Me.GrpPan.AutoSize = True
        Me.GrpPan.Controls.Add(Me.PurGrA)
        Me.GrpPan.Controls.Add(Me.PurGrE)
        Me.GrpPan.Location = New System.Drawing.Point(312, 72)
        Me.GrpPan.Margin = New System.Windows.Forms.Padding(21, 3, 3, 3)
        Me.GrpPan.Name = "GrpPan"
        Me.GrpPan.Size = New System.Drawing.Size(54, 38)
        Me.GrpPan.TabIndex = 34
        '
        'PurGrA
        '
        Me.PurGrA.AutoSize = True
        Me.PurGrA.Checked = True
        Me.PurGrA.Location = New System.Drawing.Point(0, 1)
        Me.PurGrA.Margin = New System.Windows.Forms.Padding(21, 1, 0, 1)
        Me.PurGrA.Name = "PurGrA"
        Me.PurGrA.Size = New System.Drawing.Size(36, 17)
        Me.PurGrA.TabIndex = 27
        Me.PurGrA.TabStop = True
        Me.PurGrA.Text = "All"
        Me.PurGrA.UseVisualStyleBackColor = True
        '
        'PurGrE
        '
        Me.PurGrE.AutoSize = True
        Me.PurGrE.Location = New System.Drawing.Point(0, 21)
        Me.PurGrE.Margin = New System.Windows.Forms.Padding(21, 1, 0, 0)
        Me.PurGrE.Name = "PurGrE"
        Me.PurGrE.Size = New System.Drawing.Size(54, 17)
        Me.PurGrE.TabIndex = 28
        Me.PurGrE.Text = "Empty"
        Me.PurGrE.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox6.Controls.Add(Me.PurEmp)
        Me.GroupBox6.Controls.Add(Me.PurZer)
        Me.GroupBox6.Controls.Add(Me.PurFlt)
        Me.GroupBox6.Controls.Add(Me.PurSta)
        Me.GroupBox6.Controls.Add(Me.PurLmn)
        Me.GroupBox6.Location = New System.Drawing.Point(555, 0)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(104, 125)
        Me.GroupBox6.TabIndex = 45
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Objects"
        '
        'PurEmp
        '
        Me.PurEmp.AutoSize = True
        Me.PurEmp.BackColor = System.Drawing.SystemColors.Control
        Me.PurEmp.Location = New System.Drawing.Point(10, 16)
        Me.PurEmp.Name = "PurEmp"
        Me.PurEmp.Size = New System.Drawing.Size(79, 17)
        Me.PurEmp.TabIndex = 28
        Me.PurEmp.Text = "Empty Text"
        Me.PurEmp.UseVisualStyleBackColor = True
        '
        'PurZer
        '
        Me.PurZer.AutoSize = True
        Me.PurZer.BackColor = System.Drawing.SystemColors.Control
        Me.PurZer.Location = New System.Drawing.Point(10, 36)
        Me.PurZer.Name = "PurZer"
        Me.PurZer.Size = New System.Drawing.Size(84, 17)
        Me.PurZer.TabIndex = 29
        Me.PurZer.Text = "Zero Length"
        Me.PurZer.UseVisualStyleBackColor = True
        '
        'PurFlt
        '
        Me.PurFlt.AutoSize = True
        Me.PurFlt.BackColor = System.Drawing.SystemColors.Control
        Me.PurFlt.Location = New System.Drawing.Point(10, 56)
        Me.PurFlt.Name = "PurFlt"
        Me.PurFlt.Size = New System.Drawing.Size(82, 17)
        Me.PurFlt.TabIndex = 30
        Me.PurFlt.Text = "Layer Filters"
        Me.PurFlt.UseVisualStyleBackColor = True
        '
        'PurSta
        '
        Me.PurSta.AutoSize = True
        Me.PurSta.BackColor = System.Drawing.SystemColors.Control
        Me.PurSta.Location = New System.Drawing.Point(10, 76)
        Me.PurSta.Name = "PurSta"
        Me.PurSta.Size = New System.Drawing.Size(85, 17)
        Me.PurSta.TabIndex = 31
        Me.PurSta.Text = "Layer States"
        Me.PurSta.UseVisualStyleBackColor = True
        '
        'PurLmn
        '
        Me.PurLmn.AutoSize = True
        Me.PurLmn.BackColor = System.Drawing.SystemColors.Control
        Me.PurLmn.Location = New System.Drawing.Point(10, 96)
        Me.PurLmn.Name = "PurLmn"
        Me.PurLmn.Size = New System.Drawing.Size(89, 17)
        Me.PurLmn.TabIndex = 32
        Me.PurLmn.Text = "LMAN States"
        Me.PurLmn.UseVisualStyleBackColor = True
        '
        'Frame8
        '
        Me.Frame8.BackColor = System.Drawing.SystemColors.Control
        Me.Frame8.Controls.Add(Me.PurBla)
        Me.Frame8.Location = New System.Drawing.Point(555, 131)
        Me.Frame8.Name = "Frame8"
        Me.Frame8.Size = New System.Drawing.Size(104, 185)
        Me.Frame8.TabIndex = 46
        Me.Frame8.TabStop = False
        Me.Frame8.Text = "Correct"
        '
        'PurBla
        '
        Me.PurBla.AutoSize = True
        Me.PurBla.BackColor = System.Drawing.SystemColors.Control
        Me.PurBla.Location = New System.Drawing.Point(6, 16)
        Me.PurBla.Name = "PurBla"
        Me.PurBla.Size = New System.Drawing.Size(83, 17)
        Me.PurBla.TabIndex = 34
        Me.PurBla.Text = "Blank Block"
        Me.PurBla.UseVisualStyleBackColor = True
        '
        '_Redefine
        '
        Me._Redefine.Controls.Add(Me.RedGrd)
        Me._Redefine.Controls.Add(Me.RedBar)
        Me._Redefine.Location = New System.Drawing.Point(4, 25)
        Me._Redefine.Name = "_Redefine"
        Me._Redefine.Size = New System.Drawing.Size(656, 319)
        Me._Redefine.TabIndex = 12
        Me._Redefine.Text = "Redefine"
        Me._Redefine.UseVisualStyleBackColor = True
        '
        'RedGrd
        '
        Me.RedGrd.AllowUserToAddRows = False
        Me.RedGrd.AllowUserToDeleteRows = False
        Me.RedGrd.AllowUserToResizeRows = False
        Me.RedGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.RedGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle31.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle31.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle31.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle31.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle31.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle31.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle31.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.RedGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle31
        Me.RedGrd.ColumnHeadersHeight = 20
        Me.RedGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.RedBlk, Me.RedFil})
        DataGridViewCellStyle32.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle32.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle32.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle32.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle32.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle32.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle32.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.RedGrd.DefaultCellStyle = DataGridViewCellStyle32
        Me.RedGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RedGrd.Location = New System.Drawing.Point(0, 25)
        Me.RedGrd.Name = "RedGrd"
        Me.RedGrd.RowHeadersVisible = False
        Me.RedGrd.Size = New System.Drawing.Size(656, 294)
        Me.RedGrd.TabIndex = 5
        '
        'RedBlk
        '
        Me.RedBlk.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.RedBlk.HeaderText = "Block"
        Me.RedBlk.Name = "RedBlk"
        Me.RedBlk.Width = 56
        '
        'RedFil
        '
        Me.RedFil.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.RedFil.HeaderText = "File"
        Me.RedFil.Name = "RedFil"
        '
        'RedBar
        '
        Me.RedBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.RedBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RedNew, Me.RedAdd, Me.ToolStripSeparator8, Me.RedIns, Me.RedPos, Me.RedWid})
        Me.RedBar.Location = New System.Drawing.Point(0, 0)
        Me.RedBar.Name = "RedBar"
        Me.RedBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.RedBar.Size = New System.Drawing.Size(656, 25)
        Me.RedBar.TabIndex = 6
        '
        'RedNew
        '
        Me.RedNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RedNew.Image = CType(resources.GetObject("RedNew.Image"), System.Drawing.Image)
        Me.RedNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RedNew.ImageTransparentColor = System.Drawing.Color.White
        Me.RedNew.Name = "RedNew"
        Me.RedNew.Size = New System.Drawing.Size(23, 22)
        Me.RedNew.Text = "Clear List"
        '
        'RedAdd
        '
        Me.RedAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RedAdd.Image = CType(resources.GetObject("RedAdd.Image"), System.Drawing.Image)
        Me.RedAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RedAdd.ImageTransparentColor = System.Drawing.Color.White
        Me.RedAdd.Name = "RedAdd"
        Me.RedAdd.Size = New System.Drawing.Size(23, 22)
        Me.RedAdd.Text = "Add Files"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'RedIns
        '
        Me.RedIns.CheckOnClick = True
        Me.RedIns.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RedIns.Image = CType(resources.GetObject("RedIns.Image"), System.Drawing.Image)
        Me.RedIns.ImageTransparentColor = System.Drawing.Color.White
        Me.RedIns.Name = "RedIns"
        Me.RedIns.Size = New System.Drawing.Size(23, 22)
        Me.RedIns.Text = "Reinsert / Sync Attributes"
        '
        'RedWid
        '
        Me.RedWid.CheckOnClick = True
        Me.RedWid.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RedWid.Image = CType(resources.GetObject("RedWid.Image"), System.Drawing.Image)
        Me.RedWid.ImageTransparentColor = System.Drawing.Color.White
        Me.RedWid.Name = "RedWid"
        Me.RedWid.Size = New System.Drawing.Size(23, 22)
        Me.RedWid.Text = "Preserve Widths"
        '
        '_Rename
        '
        Me._Rename.Controls.Add(Me.RenameLayout)
        Me._Rename.Location = New System.Drawing.Point(4, 25)
        Me._Rename.Name = "_Rename"
        Me._Rename.Size = New System.Drawing.Size(656, 319)
        Me._Rename.TabIndex = 6
        Me._Rename.Text = "Rename"
        Me._Rename.UseVisualStyleBackColor = True
        '
        'RenameLayout
        '
        Me.RenameLayout.ColumnCount = 6
        Me.RenameLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.RenameLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.RenameLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.RenameLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.RenameLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.RenameLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.RenameLayout.Controls.Add(Me.RenAdd, 0, 1)
        Me.RenameLayout.Controls.Add(Me.RenGrd, 0, 0)
        Me.RenameLayout.Controls.Add(Me.RenSav, 4, 1)
        Me.RenameLayout.Controls.Add(Me.RenDel, 1, 1)
        Me.RenameLayout.Controls.Add(Me.RenSel, 2, 1)
        Me.RenameLayout.Controls.Add(Me.RenLod, 3, 1)
        Me.RenameLayout.Controls.Add(Me.RenClr, 5, 1)
        Me.RenameLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RenameLayout.Location = New System.Drawing.Point(0, 0)
        Me.RenameLayout.Name = "RenameLayout"
        Me.RenameLayout.RowCount = 2
        Me.RenameLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.RenameLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RenameLayout.Size = New System.Drawing.Size(656, 319)
        Me.RenameLayout.TabIndex = 0
        '
        'RenAdd
        '
        Me.RenAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RenAdd.Location = New System.Drawing.Point(3, 293)
        Me.RenAdd.Name = "RenAdd"
        Me.RenAdd.Size = New System.Drawing.Size(103, 23)
        Me.RenAdd.TabIndex = 3
        Me.RenAdd.Text = "Add"
        Me.RenAdd.UseVisualStyleBackColor = True
        '
        'RenGrd
        '
        Me.RenGrd.AllowUserToAddRows = False
        Me.RenGrd.AllowUserToDeleteRows = False
        Me.RenGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.RenGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.RenGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.RenGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._Object, Me._OldName, Me._NewName})
        Me.RenameLayout.SetColumnSpan(Me.RenGrd, 6)
        DataGridViewCellStyle33.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle33.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle33.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle33.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle33.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle33.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle33.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.RenGrd.DefaultCellStyle = DataGridViewCellStyle33
        Me.RenGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RenGrd.Location = New System.Drawing.Point(3, 3)
        Me.RenGrd.Name = "RenGrd"
        Me.RenGrd.RowHeadersVisible = False
        Me.RenGrd.Size = New System.Drawing.Size(650, 284)
        Me.RenGrd.TabIndex = 2
        '
        '_Object
        '
        Me._Object.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me._Object.HeaderText = "Object"
        Me._Object.Items.AddRange(New Object() {"Block", "DimStyle", "Group", "Layer", "Layout", "Linetype", "TextStyle", "UCS", "View"})
        Me._Object.Name = "_Object"
        Me._Object.Width = 80
        '
        '_OldName
        '
        Me._OldName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me._OldName.HeaderText = "Old Name"
        Me._OldName.Name = "_OldName"
        Me._OldName.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me._OldName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        '_NewName
        '
        Me._NewName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me._NewName.HeaderText = "New Name"
        Me._NewName.Name = "_NewName"
        '
        'RenSav
        '
        Me.RenSav.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RenSav.Location = New System.Drawing.Point(439, 293)
        Me.RenSav.Name = "RenSav"
        Me.RenSav.Size = New System.Drawing.Size(103, 23)
        Me.RenSav.TabIndex = 7
        Me.RenSav.Text = "Save ..."
        Me.RenSav.UseVisualStyleBackColor = True
        '
        'RenDel
        '
        Me.RenDel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RenDel.Location = New System.Drawing.Point(112, 293)
        Me.RenDel.Name = "RenDel"
        Me.RenDel.Size = New System.Drawing.Size(103, 23)
        Me.RenDel.TabIndex = 9
        Me.RenDel.Text = "Delete"
        Me.RenDel.UseVisualStyleBackColor = True
        '
        'RenSel
        '
        Me.RenSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RenSel.Location = New System.Drawing.Point(221, 293)
        Me.RenSel.Name = "RenSel"
        Me.RenSel.Size = New System.Drawing.Size(103, 23)
        Me.RenSel.TabIndex = 4
        Me.RenSel.Text = "Select ..."
        Me.RenSel.UseVisualStyleBackColor = True
        '
        'RenLod
        '
        Me.RenLod.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RenLod.Location = New System.Drawing.Point(330, 293)
        Me.RenLod.Name = "RenLod"
        Me.RenLod.Size = New System.Drawing.Size(103, 23)
        Me.RenLod.TabIndex = 8
        Me.RenLod.Text = "Load ..."
        Me.RenLod.UseVisualStyleBackColor = True
        '
        'RenClr
        '
        Me.RenClr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RenClr.Location = New System.Drawing.Point(548, 293)
        Me.RenClr.Name = "RenClr"
        Me.RenClr.Size = New System.Drawing.Size(105, 23)
        Me.RenClr.TabIndex = 5
        Me.RenClr.Text = "Clear"
        Me.RenClr.UseVisualStyleBackColor = True
        '
        '_Repath
        '
        Me._Repath.Controls.Add(Me.RepathLayout)
        Me._Repath.Location = New System.Drawing.Point(4, 25)
        Me._Repath.Name = "_Repath"
        Me._Repath.Size = New System.Drawing.Size(656, 319)
        Me._Repath.TabIndex = 7
        Me._Repath.Text = "Repath"
        Me._Repath.UseVisualStyleBackColor = True
        '
        'RepathLayout
        '
        Me.RepathLayout.ColumnCount = 5
        Me.RepathLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.RepathLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.RepathLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.RepathLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.RepathLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.RepathLayout.Controls.Add(Me.RepathRowAdd, 0, 1)
        Me.RepathLayout.Controls.Add(Me.RepathPrcGrd, 0, 0)
        Me.RepathLayout.Controls.Add(Me.RepathFilSav, 3, 1)
        Me.RepathLayout.Controls.Add(Me.RepathRowDel, 1, 1)
        Me.RepathLayout.Controls.Add(Me.RepathFilLod, 2, 1)
        Me.RepathLayout.Controls.Add(Me.RepathRowClr, 4, 1)
        Me.RepathLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RepathLayout.Location = New System.Drawing.Point(0, 0)
        Me.RepathLayout.Name = "RepathLayout"
        Me.RepathLayout.RowCount = 2
        Me.RepathLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.RepathLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RepathLayout.Size = New System.Drawing.Size(656, 319)
        Me.RepathLayout.TabIndex = 1
        '
        'RepathRowAdd
        '
        Me.RepathRowAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RepathRowAdd.Location = New System.Drawing.Point(3, 293)
        Me.RepathRowAdd.Name = "RepathRowAdd"
        Me.RepathRowAdd.Size = New System.Drawing.Size(125, 23)
        Me.RepathRowAdd.TabIndex = 3
        Me.RepathRowAdd.Text = "Add"
        Me.RepathRowAdd.UseVisualStyleBackColor = True
        '
        'RepathPrcGrd
        '
        Me.RepathPrcGrd.AllowUserToAddRows = False
        Me.RepathPrcGrd.AllowUserToDeleteRows = False
        Me.RepathPrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.RepathPrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.RepathPrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.RepathPrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._RepathObject, Me._RepathMatch, Me._RepathFind, Me._RepathReplace})
        Me.RepathLayout.SetColumnSpan(Me.RepathPrcGrd, 5)
        DataGridViewCellStyle34.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle34.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle34.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle34.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle34.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle34.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle34.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.RepathPrcGrd.DefaultCellStyle = DataGridViewCellStyle34
        Me.RepathPrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RepathPrcGrd.Location = New System.Drawing.Point(3, 3)
        Me.RepathPrcGrd.Name = "RepathPrcGrd"
        Me.RepathPrcGrd.RowHeadersVisible = False
        Me.RepathPrcGrd.Size = New System.Drawing.Size(650, 284)
        Me.RepathPrcGrd.TabIndex = 2
        '
        '_RepathObject
        '
        Me._RepathObject.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me._RepathObject.HeaderText = "Object"
        Me._RepathObject.Items.AddRange(New Object() {"Xref", "Image", "Style", "Shape"})
        Me._RepathObject.Name = "_RepathObject"
        Me._RepathObject.Width = 80
        '
        '_RepathMatch
        '
        Me._RepathMatch.HeaderText = "Match"
        Me._RepathMatch.Items.AddRange(New Object() {"Whole", "Left", "Mid", "Right"})
        Me._RepathMatch.Name = "_RepathMatch"
        Me._RepathMatch.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me._RepathMatch.Width = 80
        '
        '_RepathFind
        '
        Me._RepathFind.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me._RepathFind.HeaderText = "Find"
        Me._RepathFind.Name = "_RepathFind"
        '
        '_RepathReplace
        '
        Me._RepathReplace.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me._RepathReplace.HeaderText = "Replacement"
        Me._RepathReplace.Name = "_RepathReplace"
        '
        'RepathFilSav
        '
        Me.RepathFilSav.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RepathFilSav.Location = New System.Drawing.Point(396, 293)
        Me.RepathFilSav.Name = "RepathFilSav"
        Me.RepathFilSav.Size = New System.Drawing.Size(125, 23)
        Me.RepathFilSav.TabIndex = 7
        Me.RepathFilSav.Text = "Save ..."
        Me.RepathFilSav.UseVisualStyleBackColor = True
        '
        'RepathRowDel
        '
        Me.RepathRowDel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RepathRowDel.Location = New System.Drawing.Point(134, 293)
        Me.RepathRowDel.Name = "RepathRowDel"
        Me.RepathRowDel.Size = New System.Drawing.Size(125, 23)
        Me.RepathRowDel.TabIndex = 9
        Me.RepathRowDel.Text = "Delete"
        Me.RepathRowDel.UseVisualStyleBackColor = True
        '
        'RepathFilLod
        '
        Me.RepathFilLod.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RepathFilLod.Location = New System.Drawing.Point(265, 293)
        Me.RepathFilLod.Name = "RepathFilLod"
        Me.RepathFilLod.Size = New System.Drawing.Size(125, 23)
        Me.RepathFilLod.TabIndex = 8
        Me.RepathFilLod.Text = "Load ..."
        Me.RepathFilLod.UseVisualStyleBackColor = True
        '
        'RepathRowClr
        '
        Me.RepathRowClr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RepathRowClr.Location = New System.Drawing.Point(527, 293)
        Me.RepathRowClr.Name = "RepathRowClr"
        Me.RepathRowClr.Size = New System.Drawing.Size(126, 23)
        Me.RepathRowClr.TabIndex = 5
        Me.RepathRowClr.Text = "Clear"
        Me.RepathRowClr.UseVisualStyleBackColor = True
        '
        '_Replace
        '
        Me._Replace.Controls.Add(Me.ReplaceLayout)
        Me._Replace.Location = New System.Drawing.Point(4, 25)
        Me._Replace.Name = "_Replace"
        Me._Replace.Size = New System.Drawing.Size(656, 319)
        Me._Replace.TabIndex = 5
        Me._Replace.Text = "Replace"
        Me._Replace.UseVisualStyleBackColor = True
        '
        'ReplaceLayout
        '
        Me.ReplaceLayout.ColumnCount = 2
        Me.ReplaceLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 24.91103!))
        Me.ReplaceLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 75.08897!))
        Me.ReplaceLayout.Controls.Add(Me.GroupBox12, 1, 2)
        Me.ReplaceLayout.Controls.Add(Me.GroupBox9, 0, 0)
        Me.ReplaceLayout.Controls.Add(Me.GroupBox10, 1, 0)
        Me.ReplaceLayout.Controls.Add(Me.GroupBox11, 1, 1)
        Me.ReplaceLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReplaceLayout.Location = New System.Drawing.Point(0, 0)
        Me.ReplaceLayout.Margin = New System.Windows.Forms.Padding(0)
        Me.ReplaceLayout.Name = "ReplaceLayout"
        Me.ReplaceLayout.RowCount = 3
        Me.ReplaceLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 53.0!))
        Me.ReplaceLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ReplaceLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ReplaceLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ReplaceLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ReplaceLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ReplaceLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ReplaceLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ReplaceLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ReplaceLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ReplaceLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ReplaceLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ReplaceLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ReplaceLayout.Size = New System.Drawing.Size(656, 319)
        Me.ReplaceLayout.TabIndex = 4
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.ReplaceRepGrd)
        Me.GroupBox12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox12.Location = New System.Drawing.Point(166, 189)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.GroupBox12.Size = New System.Drawing.Size(487, 127)
        Me.GroupBox12.TabIndex = 3
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Replace"
        '
        'ReplaceRepGrd
        '
        Me.ReplaceRepGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle39.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle39.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle39.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle39.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle39.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ReplaceRepGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle39
        Me.ReplaceRepGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ReplaceRepGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewComboBoxColumn1, Me.DataGridViewComboBoxColumn2, Me.DataGridViewTextBoxColumn1})
        DataGridViewCellStyle38.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle38.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle38.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle38.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle38.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle38.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle38.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ReplaceRepGrd.DefaultCellStyle = DataGridViewCellStyle38
        Me.ReplaceRepGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReplaceRepGrd.Location = New System.Drawing.Point(6, 16)
        Me.ReplaceRepGrd.Name = "ReplaceRepGrd"
        Me.ReplaceRepGrd.RowHeadersWidth = 24
        Me.ReplaceRepGrd.Size = New System.Drawing.Size(475, 105)
        Me.ReplaceRepGrd.TabIndex = 3
        '
        'DataGridViewComboBoxColumn1
        '
        Me.DataGridViewComboBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewComboBoxColumn1.HeaderText = "Field"
        Me.DataGridViewComboBoxColumn1.Name = "DataGridViewComboBoxColumn1"
        Me.DataGridViewComboBoxColumn1.Width = 120
        '
        'DataGridViewComboBoxColumn2
        '
        Me.DataGridViewComboBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewComboBoxColumn2.HeaderText = "Operator"
        Me.DataGridViewComboBoxColumn2.Name = "DataGridViewComboBoxColumn2"
        Me.DataGridViewComboBoxColumn2.Width = 60
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.HeaderText = "Value"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.ReplacePrcLst)
        Me.GroupBox9.Controls.Add(Me.AssignLayout)
        Me.GroupBox9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox9.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.ReplaceLayout.SetRowSpan(Me.GroupBox9, 3)
        Me.GroupBox9.Size = New System.Drawing.Size(157, 313)
        Me.GroupBox9.TabIndex = 0
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Assignments"
        '
        'ReplacePrcLst
        '
        Me.ReplacePrcLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReplacePrcLst.FormattingEnabled = True
        Me.ReplacePrcLst.Location = New System.Drawing.Point(6, 16)
        Me.ReplacePrcLst.Name = "ReplacePrcLst"
        Me.ReplacePrcLst.Size = New System.Drawing.Size(145, 245)
        Me.ReplacePrcLst.TabIndex = 0
        '
        'AssignLayout
        '
        Me.AssignLayout.AutoSize = True
        Me.AssignLayout.ColumnCount = 3
        Me.AssignLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.AssignLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.AssignLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.AssignLayout.Controls.Add(Me.ReplaceLoad, 0, 1)
        Me.AssignLayout.Controls.Add(Me.ReplaceSave, 0, 1)
        Me.AssignLayout.Controls.Add(Me.ReplaceSort, 0, 1)
        Me.AssignLayout.Controls.Add(Me.ReplaceAdd, 0, 0)
        Me.AssignLayout.Controls.Add(Me.ReplaceDelete, 1, 0)
        Me.AssignLayout.Controls.Add(Me.ReplaceClear, 2, 0)
        Me.AssignLayout.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.AssignLayout.Location = New System.Drawing.Point(6, 261)
        Me.AssignLayout.Name = "AssignLayout"
        Me.AssignLayout.RowCount = 2
        Me.AssignLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AssignLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AssignLayout.Size = New System.Drawing.Size(145, 46)
        Me.AssignLayout.TabIndex = 1
        '
        'ReplaceLoad
        '
        Me.ReplaceLoad.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReplaceLoad.Location = New System.Drawing.Point(0, 23)
        Me.ReplaceLoad.Margin = New System.Windows.Forms.Padding(0)
        Me.ReplaceLoad.Name = "ReplaceLoad"
        Me.ReplaceLoad.Size = New System.Drawing.Size(48, 23)
        Me.ReplaceLoad.TabIndex = 4
        Me.ReplaceLoad.Text = "Load"
        Me.ReplaceLoad.UseVisualStyleBackColor = True
        '
        'ReplaceSave
        '
        Me.ReplaceSave.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReplaceSave.Location = New System.Drawing.Point(48, 23)
        Me.ReplaceSave.Margin = New System.Windows.Forms.Padding(0)
        Me.ReplaceSave.Name = "ReplaceSave"
        Me.ReplaceSave.Size = New System.Drawing.Size(48, 23)
        Me.ReplaceSave.TabIndex = 5
        Me.ReplaceSave.Text = "Save"
        Me.ReplaceSave.UseVisualStyleBackColor = True
        '
        'ReplaceSort
        '
        Me.ReplaceSort.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReplaceSort.Location = New System.Drawing.Point(96, 23)
        Me.ReplaceSort.Margin = New System.Windows.Forms.Padding(0)
        Me.ReplaceSort.Name = "ReplaceSort"
        Me.ReplaceSort.Size = New System.Drawing.Size(49, 23)
        Me.ReplaceSort.TabIndex = 6
        Me.ReplaceSort.Text = "Sort"
        Me.ReplaceSort.UseVisualStyleBackColor = True
        '
        'ReplaceAdd
        '
        Me.ReplaceAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReplaceAdd.Location = New System.Drawing.Point(0, 0)
        Me.ReplaceAdd.Margin = New System.Windows.Forms.Padding(0)
        Me.ReplaceAdd.Name = "ReplaceAdd"
        Me.ReplaceAdd.Size = New System.Drawing.Size(48, 23)
        Me.ReplaceAdd.TabIndex = 1
        Me.ReplaceAdd.Text = "Add"
        Me.ReplaceAdd.UseVisualStyleBackColor = True
        '
        'ReplaceDelete
        '
        Me.ReplaceDelete.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReplaceDelete.Location = New System.Drawing.Point(48, 0)
        Me.ReplaceDelete.Margin = New System.Windows.Forms.Padding(0)
        Me.ReplaceDelete.Name = "ReplaceDelete"
        Me.ReplaceDelete.Size = New System.Drawing.Size(48, 23)
        Me.ReplaceDelete.TabIndex = 2
        Me.ReplaceDelete.Text = "Delete"
        Me.ReplaceDelete.UseVisualStyleBackColor = True
        '
        'ReplaceClear
        '
        Me.ReplaceClear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReplaceClear.Location = New System.Drawing.Point(96, 0)
        Me.ReplaceClear.Margin = New System.Windows.Forms.Padding(0)
        Me.ReplaceClear.Name = "ReplaceClear"
        Me.ReplaceClear.Size = New System.Drawing.Size(49, 23)
        Me.ReplaceClear.TabIndex = 3
        Me.ReplaceClear.Text = "Clear"
        Me.ReplaceClear.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.RepObjTyp)
        Me.GroupBox10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox10.Location = New System.Drawing.Point(166, 3)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(6, 3, 6, 3)
        Me.GroupBox10.Size = New System.Drawing.Size(487, 47)
        Me.GroupBox10.TabIndex = 1
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Object Type"
        '
        'RepObjTyp
        '
        Me.RepObjTyp.Dock = System.Windows.Forms.DockStyle.Top
        Me.RepObjTyp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RepObjTyp.FormattingEnabled = True
        Me.RepObjTyp.Items.AddRange(New Object() {"*", "Obj2dPolyline", "Obj3dPolyline", "Obj3dSolid", "ObjArc", "ObjAttribute", "ObjBlockReference", "ObjCircle", "ObjDimension", "ObjEllipse", "ObjFace", "ObjHatch", "ObjLeader", "ObjLine", "ObjMLeader", "ObjMline", "ObjMText", "ObjPoint", "ObjPolyline", "ObjRasterImage", "ObjRay", "ObjRegion", "ObjSolid", "ObjSpline", "ObjText", "ObjXline"})
        Me.RepObjTyp.Location = New System.Drawing.Point(6, 16)
        Me.RepObjTyp.Name = "RepObjTyp"
        Me.RepObjTyp.Size = New System.Drawing.Size(475, 21)
        Me.RepObjTyp.Sorted = True
        Me.RepObjTyp.TabIndex = 0
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.ReplaceFndGrd)
        Me.GroupBox11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox11.Location = New System.Drawing.Point(166, 56)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.GroupBox11.Size = New System.Drawing.Size(487, 127)
        Me.GroupBox11.TabIndex = 2
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Find"
        '
        'ReplaceFndGrd
        '
        Me.ReplaceFndGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle44.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle44.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle44.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle44.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle44.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ReplaceFndGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle44
        Me.ReplaceFndGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ReplaceFndGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._Field, Me._Operator, Me._Value})
        DataGridViewCellStyle43.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle43.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle43.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle43.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle43.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle43.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle43.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ReplaceFndGrd.DefaultCellStyle = DataGridViewCellStyle43
        Me.ReplaceFndGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReplaceFndGrd.Location = New System.Drawing.Point(6, 16)
        Me.ReplaceFndGrd.Name = "ReplaceFndGrd"
        Me.ReplaceFndGrd.RowHeadersWidth = 24
        Me.ReplaceFndGrd.Size = New System.Drawing.Size(475, 105)
        Me.ReplaceFndGrd.TabIndex = 2
        '
        '_Field
        '
        Me._Field.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me._Field.HeaderText = "Field"
        Me._Field.Name = "_Field"
        Me._Field.Width = 120
        '
        '_Operator
        '
        Me._Operator.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me._Operator.HeaderText = "Operator"
        Me._Operator.Name = "_Operator"
        Me._Operator.Width = 60
        '
        '_Value
        '
        Me._Value.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me._Value.HeaderText = "Value"
        Me._Value.Name = "_Value"
        '
        '_SetVar
        '
        Me._SetVar.Controls.Add(Me.VarGrd)
        Me._SetVar.Controls.Add(Me.VarBar)
        Me._SetVar.Location = New System.Drawing.Point(4, 25)
        Me._SetVar.Name = "_SetVar"
        Me._SetVar.Size = New System.Drawing.Size(656, 319)
        Me._SetVar.TabIndex = 13
        Me._SetVar.Text = "SetVar"
        Me._SetVar.UseVisualStyleBackColor = True
        '
        'VarGrd
        '
        Me.VarGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.VarGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.VarGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.VarGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.VarNam, Me.VarVal})
        DataGridViewCellStyle48.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle48.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle48.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle48.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle48.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle48.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle48.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.VarGrd.DefaultCellStyle = DataGridViewCellStyle48
        Me.VarGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VarGrd.Location = New System.Drawing.Point(0, 0)
        Me.VarGrd.Name = "VarGrd"
        Me.VarGrd.RowHeadersWidth = 24
        Me.VarGrd.Size = New System.Drawing.Size(633, 319)
        Me.VarGrd.TabIndex = 39
        '
        'VarNam
        '
        Me.VarNam.HeaderText = "Variable"
        Me.VarNam.Name = "VarNam"
        Me.VarNam.Width = 151
        '
        'VarVal
        '
        Me.VarVal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.VarVal.HeaderText = "Set To Value"
        Me.VarVal.Name = "VarVal"
        '
        'VarBar
        '
        Me.VarBar.Dock = System.Windows.Forms.DockStyle.Right
        Me.VarBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.VarBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VarNew, Me.VarLod, Me.VarSav, Me.ToolStripSeparator7, Me.VarGet, Me.ToolStripSeparator5, Me.VarAdd, Me.VarDel, Me.ToolStripSeparator6, Me.VarPrt})
        Me.VarBar.Location = New System.Drawing.Point(633, 0)
        Me.VarBar.Name = "VarBar"
        Me.VarBar.Padding = New System.Windows.Forms.Padding(0)
        Me.VarBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.VarBar.Size = New System.Drawing.Size(23, 319)
        Me.VarBar.TabIndex = 40
        '
        'VarNew
        '
        Me.VarNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.VarNew.Image = CType(resources.GetObject("VarNew.Image"), System.Drawing.Image)
        Me.VarNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.VarNew.ImageTransparentColor = System.Drawing.Color.White
        Me.VarNew.Name = "VarNew"
        Me.VarNew.Size = New System.Drawing.Size(22, 20)
        Me.VarNew.Text = "Clear Grid"
        '
        'VarLod
        '
        Me.VarLod.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.VarLod.Image = CType(resources.GetObject("VarLod.Image"), System.Drawing.Image)
        Me.VarLod.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.VarLod.ImageTransparentColor = System.Drawing.Color.White
        Me.VarLod.Name = "VarLod"
        Me.VarLod.Size = New System.Drawing.Size(22, 20)
        Me.VarLod.Text = "Load Settings ..."
        '
        'VarSav
        '
        Me.VarSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.VarSav.Image = CType(resources.GetObject("VarSav.Image"), System.Drawing.Image)
        Me.VarSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.VarSav.ImageTransparentColor = System.Drawing.Color.White
        Me.VarSav.Name = "VarSav"
        Me.VarSav.Size = New System.Drawing.Size(22, 20)
        Me.VarSav.Text = "Save Settings ..."
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(22, 6)
        '
        'VarGet
        '
        Me.VarGet.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.VarGet.Image = CType(resources.GetObject("VarGet.Image"), System.Drawing.Image)
        Me.VarGet.ImageTransparentColor = System.Drawing.Color.White
        Me.VarGet.Name = "VarGet"
        Me.VarGet.Size = New System.Drawing.Size(22, 20)
        Me.VarGet.Text = "Get Currrent Value"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(22, 6)
        '
        'VarAdd
        '
        Me.VarAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.VarAdd.Image = CType(resources.GetObject("VarAdd.Image"), System.Drawing.Image)
        Me.VarAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.VarAdd.ImageTransparentColor = System.Drawing.Color.White
        Me.VarAdd.Name = "VarAdd"
        Me.VarAdd.Size = New System.Drawing.Size(22, 20)
        Me.VarAdd.Text = "Row Add"
        '
        'VarDel
        '
        Me.VarDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.VarDel.Image = CType(resources.GetObject("VarDel.Image"), System.Drawing.Image)
        Me.VarDel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.VarDel.ImageTransparentColor = System.Drawing.Color.White
        Me.VarDel.Name = "VarDel"
        Me.VarDel.Size = New System.Drawing.Size(22, 20)
        Me.VarDel.Text = "Row Delete"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(22, 6)
        '
        'VarPrt
        '
        Me.VarPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.VarPrt.Image = CType(resources.GetObject("VarPrt.Image"), System.Drawing.Image)
        Me.VarPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.VarPrt.ImageTransparentColor = System.Drawing.Color.White
        Me.VarPrt.Name = "VarPrt"
        Me.VarPrt.Size = New System.Drawing.Size(22, 20)
        Me.VarPrt.Text = "Print"
        '
        '_States
        '
        Me._States.Controls.Add(Me.StaGrd)
        Me._States.Controls.Add(Me.StaBar)
        Me._States.Location = New System.Drawing.Point(4, 25)
        Me._States.Name = "_States"
        Me._States.Size = New System.Drawing.Size(656, 319)
        Me._States.TabIndex = 11
        Me._States.Text = "States"
        Me._States.UseVisualStyleBackColor = True
        '
        'StaGrd
        '
        Me.StaGrd.AllowUserToAddRows = False
        Me.StaGrd.AllowUserToDeleteRows = False
        Me.StaGrd.AllowUserToResizeColumns = False
        Me.StaGrd.AllowUserToResizeRows = False
        Me.StaGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle53.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle53.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle53.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle53.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle53.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle53.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle53.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.StaGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle53
        Me.StaGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.StaGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.StaCom, Me.StaPrm})
        DataGridViewCellStyle45.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle45.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle45.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle45.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle45.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle45.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle45.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.StaGrd.DefaultCellStyle = DataGridViewCellStyle45
        Me.StaGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StaGrd.Location = New System.Drawing.Point(0, 26)
        Me.StaGrd.Name = "StaGrd"
        Me.StaGrd.RowHeadersVisible = False
        Me.StaGrd.Size = New System.Drawing.Size(656, 293)
        Me.StaGrd.TabIndex = 10
        '
        'StaCom
        '
        Me.StaCom.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.StaCom.HeaderText = "Command"
        Me.StaCom.Name = "StaCom"
        Me.StaCom.ReadOnly = True
        Me.StaCom.Width = 79
        '
        'StaPrm
        '
        Me.StaPrm.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.StaPrm.HeaderText = "Parameter(s)"
        Me.StaPrm.Name = "StaPrm"
        '
        'StaBar
        '
        Me.StaBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.StaBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StaNew, Me.ToolStripSeparator4, Me.StaCmd, Me.StaAdd, Me.ToolStripSeparator3, Me.StaDel, Me.StaMup, Me.StaMdn})
        Me.StaBar.Location = New System.Drawing.Point(0, 0)
        Me.StaBar.Name = "StaBar"
        Me.StaBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.StaBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.StaBar.Size = New System.Drawing.Size(656, 26)
        Me.StaBar.TabIndex = 9
        '
        'StaNew
        '
        Me.StaNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StaNew.Image = CType(resources.GetObject("StaNew.Image"), System.Drawing.Image)
        Me.StaNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.StaNew.ImageTransparentColor = System.Drawing.Color.White
        Me.StaNew.Name = "StaNew"
        Me.StaNew.Size = New System.Drawing.Size(23, 20)
        Me.StaNew.Text = "Clear List"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 23)
        '
        'StaCmd
        '
        Me.StaCmd.AutoSize = False
        Me.StaCmd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StaCmd.Items.AddRange(New Object() {"Delete", "Describe", "Export", "Import", "Rename", "Restore"})
        Me.StaCmd.Name = "StaCmd"
        Me.StaCmd.Size = New System.Drawing.Size(99, 23)
        Me.StaCmd.Sorted = True
        '
        'StaAdd
        '
        Me.StaAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StaAdd.Image = CType(resources.GetObject("StaAdd.Image"), System.Drawing.Image)
        Me.StaAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.StaAdd.ImageTransparentColor = System.Drawing.Color.White
        Me.StaAdd.Name = "StaAdd"
        Me.StaAdd.Size = New System.Drawing.Size(23, 20)
        Me.StaAdd.Text = "Add Command"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 23)
        '
        'StaDel
        '
        Me.StaDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StaDel.Image = CType(resources.GetObject("StaDel.Image"), System.Drawing.Image)
        Me.StaDel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.StaDel.ImageTransparentColor = System.Drawing.Color.White
        Me.StaDel.Name = "StaDel"
        Me.StaDel.Size = New System.Drawing.Size(23, 20)
        Me.StaDel.Text = "Delete Row"
        '
        'StaMup
        '
        Me.StaMup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StaMup.Image = CType(resources.GetObject("StaMup.Image"), System.Drawing.Image)
        Me.StaMup.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.StaMup.ImageTransparentColor = System.Drawing.Color.White
        Me.StaMup.Name = "StaMup"
        Me.StaMup.Size = New System.Drawing.Size(23, 20)
        Me.StaMup.Text = "Move Up"
        '
        'StaMdn
        '
        Me.StaMdn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StaMdn.Image = CType(resources.GetObject("StaMdn.Image"), System.Drawing.Image)
        Me.StaMdn.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.StaMdn.ImageTransparentColor = System.Drawing.Color.White
        Me.StaMdn.Name = "StaMdn"
        Me.StaMdn.Size = New System.Drawing.Size(23, 20)
        Me.StaMdn.Text = "Move Down"
        '
        '_Tables
        '
        Me._Tables.Controls.Add(Me.TablesResGrd)
        Me._Tables.Controls.Add(Me.TblBar)
        Me._Tables.Location = New System.Drawing.Point(4, 25)
        Me._Tables.Name = "_Tables"
        Me._Tables.Size = New System.Drawing.Size(656, 319)
        Me._Tables.TabIndex = 8
        Me._Tables.Text = "Tables"
        Me._Tables.UseVisualStyleBackColor = True
        '
        'TablesResGrd
        '
        Me.TablesResGrd.AllowUserToAddRows = False
        Me.TablesResGrd.AllowUserToDeleteRows = False
        Me.TablesResGrd.AllowUserToResizeColumns = False
        Me.TablesResGrd.AllowUserToResizeRows = False
        Me.TablesResGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle55.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle55.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle55.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle55.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle55.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle55.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle55.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TablesResGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle55
        Me.TablesResGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle42.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle42.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle42.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle42.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle42.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle42.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle42.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.TablesResGrd.DefaultCellStyle = DataGridViewCellStyle42
        Me.TablesResGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TablesResGrd.Location = New System.Drawing.Point(0, 26)
        Me.TablesResGrd.Name = "TablesResGrd"
        Me.TablesResGrd.RowHeadersVisible = False
        Me.TablesResGrd.Size = New System.Drawing.Size(656, 293)
        Me.TablesResGrd.TabIndex = 6
        '
        'TblBar
        '
        Me.TblBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TblBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TablesObjTyp, Me.ToolStripSeparator2, Me.TablesClpCpy, Me.TablesFilSav, Me.TablesPrint, Me.TablesDrwTbl, Me.TablesExpExl, Me.TablesExpWrd})
        Me.TblBar.Location = New System.Drawing.Point(0, 0)
        Me.TblBar.Name = "TblBar"
        Me.TblBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.TblBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TblBar.Size = New System.Drawing.Size(656, 26)
        Me.TblBar.TabIndex = 5
        '
        'TablesObjTyp
        '
        Me.TablesObjTyp.AutoSize = False
        Me.TablesObjTyp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TablesObjTyp.Enabled = False
        Me.TablesObjTyp.Items.AddRange(New Object() {"AppID", "Block", "DimStyle", "Group", "Layer", "Layout", "Linetype", "Properties", "TableStyle", "TextStyle", "UCS", "View", "Xref"})
        Me.TablesObjTyp.Name = "TablesObjTyp"
        Me.TablesObjTyp.Size = New System.Drawing.Size(198, 23)
        Me.TablesObjTyp.Sorted = True
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 23)
        '
        'TablesClpCpy
        '
        Me.TablesClpCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TablesClpCpy.Image = CType(resources.GetObject("TablesClpCpy.Image"), System.Drawing.Image)
        Me.TablesClpCpy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TablesClpCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.TablesClpCpy.Name = "TablesClpCpy"
        Me.TablesClpCpy.Size = New System.Drawing.Size(23, 20)
        Me.TablesClpCpy.Text = "Copy to Clipboard"
        '
        'TablesFilSav
        '
        Me.TablesFilSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TablesFilSav.Image = CType(resources.GetObject("TablesFilSav.Image"), System.Drawing.Image)
        Me.TablesFilSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TablesFilSav.ImageTransparentColor = System.Drawing.Color.White
        Me.TablesFilSav.Name = "TablesFilSav"
        Me.TablesFilSav.Size = New System.Drawing.Size(23, 20)
        Me.TablesFilSav.Text = "Save"
        '
        'TablesPrint
        '
        Me.TablesPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TablesPrint.Image = CType(resources.GetObject("TablesPrint.Image"), System.Drawing.Image)
        Me.TablesPrint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TablesPrint.ImageTransparentColor = System.Drawing.Color.White
        Me.TablesPrint.Name = "TablesPrint"
        Me.TablesPrint.Size = New System.Drawing.Size(23, 20)
        Me.TablesPrint.Text = "Print"
        '
        'TablesDrwTbl
        '
        Me.TablesDrwTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TablesDrwTbl.Image = CType(resources.GetObject("TablesDrwTbl.Image"), System.Drawing.Image)
        Me.TablesDrwTbl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TablesDrwTbl.ImageTransparentColor = System.Drawing.Color.White
        Me.TablesDrwTbl.Name = "TablesDrwTbl"
        Me.TablesDrwTbl.Size = New System.Drawing.Size(23, 20)
        Me.TablesDrwTbl.Text = "Place as Table"
        '
        'TablesExpExl
        '
        Me.TablesExpExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TablesExpExl.Image = CType(resources.GetObject("TablesExpExl.Image"), System.Drawing.Image)
        Me.TablesExpExl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TablesExpExl.ImageTransparentColor = System.Drawing.Color.White
        Me.TablesExpExl.Name = "TablesExpExl"
        Me.TablesExpExl.Size = New System.Drawing.Size(23, 20)
        Me.TablesExpExl.Text = "Export To Excel"
        '
        'TablesExpWrd
        '
        Me.TablesExpWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TablesExpWrd.Image = CType(resources.GetObject("TablesExpWrd.Image"), System.Drawing.Image)
        Me.TablesExpWrd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TablesExpWrd.ImageTransparentColor = System.Drawing.Color.White
        Me.TablesExpWrd.Name = "TablesExpWrd"
        Me.TablesExpWrd.Size = New System.Drawing.Size(23, 20)
        Me.TablesExpWrd.Text = "Export to Word"
        '
        'PreDat
        '
        Me.PreDat.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PreDat.AutoSize = True
        Me.PreDat.Location = New System.Drawing.Point(153, 4)
        Me.PreDat.Name = "PreDat"
        Me.PreDat.Size = New System.Drawing.Size(141, 17)
        Me.PreDat.TabIndex = 7
        Me.PreDat.Text = "Preserve File Date/Time"
        Me.PreDat.UseVisualStyleBackColor = True
        '
        'DwgBak
        '
        Me.DwgBak.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DwgBak.AutoSize = True
        Me.DwgBak.Location = New System.Drawing.Point(3, 4)
        Me.DwgBak.Name = "DwgBak"
        Me.DwgBak.Size = New System.Drawing.Size(144, 17)
        Me.DwgBak.TabIndex = 6
        Me.DwgBak.Text = "Backup Existing Drawing"
        Me.DwgBak.UseVisualStyleBackColor = True
        '
        'CmdLst
        '
        Me.CmdLst.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdLst.BackColor = System.Drawing.SystemColors.Control
        Me.CmdLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CmdLst.FormattingEnabled = True
        Me.CmdLst.Location = New System.Drawing.Point(3, 30)
        Me.CmdLst.Name = "CmdLst"
        Me.CmdLst.Size = New System.Drawing.Size(57, 195)
        Me.CmdLst.TabIndex = 0
        '
        'CmdFrm
        '
        Me.CmdFrm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdFrm.Controls.Add(Me.CmdLyo)
        Me.CmdFrm.Location = New System.Drawing.Point(3, 3)
        Me.CmdFrm.Name = "CmdFrm"
        Me.CmdFrm.Padding = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.CmdFrm.Size = New System.Drawing.Size(93, 250)
        Me.CmdFrm.TabIndex = 5
        Me.CmdFrm.TabStop = False
        Me.CmdFrm.Text = "Process List"
        '
        'CmdLyo
        '
        Me.CmdLyo.AutoSize = True
        Me.CmdLyo.ColumnCount = 2
        Me.CmdLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.CmdLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.CmdLyo.Controls.Add(Me.CmdLst, 0, 1)
        Me.CmdLyo.Controls.Add(Me.CmdNam, 0, 0)
        Me.CmdLyo.Controls.Add(Me.CmdBar, 1, 1)
        Me.CmdLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CmdLyo.Location = New System.Drawing.Point(3, 19)
        Me.CmdLyo.Name = "CmdLyo"
        Me.CmdLyo.RowCount = 2
        Me.CmdLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.CmdLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.CmdLyo.Size = New System.Drawing.Size(87, 228)
        Me.CmdLyo.TabIndex = 1
        '
        'CmdNam
        '
        Me.CmdNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdLyo.SetColumnSpan(Me.CmdNam, 2)
        Me.CmdNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmdNam.FormattingEnabled = True
        Me.CmdNam.Items.AddRange(New Object() {"Blocks", "Extract", "Layer", "PropSet", "Purge", "Redefine", "Rename", "Repath", "Replace", "SetVar", "States", "Tables"})
        Me.CmdNam.Location = New System.Drawing.Point(3, 3)
        Me.CmdNam.Name = "CmdNam"
        Me.CmdNam.Size = New System.Drawing.Size(81, 21)
        Me.CmdNam.Sorted = True
        Me.CmdNam.TabIndex = 1
        '
        'CmdBar
        '
        Me.CmdBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.CmdBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CmdAdd, Me.CmdDel, Me.CmdMup, Me.CmdMdn})
        Me.CmdBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.CmdBar.Location = New System.Drawing.Point(63, 27)
        Me.CmdBar.Name = "CmdBar"
        Me.CmdBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.CmdBar.Size = New System.Drawing.Size(24, 94)
        Me.CmdBar.TabIndex = 2
        '
        'CmdAdd
        '
        Me.CmdAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CmdAdd.Image = CType(resources.GetObject("CmdAdd.Image"), System.Drawing.Image)
        Me.CmdAdd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CmdAdd.ImageTransparentColor = System.Drawing.Color.White
        Me.CmdAdd.Name = "CmdAdd"
        Me.CmdAdd.Size = New System.Drawing.Size(22, 20)
        Me.CmdAdd.Text = "Add Process"
        '
        'CmdDel
        '
        Me.CmdDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CmdDel.Image = CType(resources.GetObject("CmdDel.Image"), System.Drawing.Image)
        Me.CmdDel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CmdDel.ImageTransparentColor = System.Drawing.Color.White
        Me.CmdDel.Name = "CmdDel"
        Me.CmdDel.Size = New System.Drawing.Size(22, 20)
        Me.CmdDel.Text = "Delete Process"
        '
        'CmdMup
        '
        Me.CmdMup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CmdMup.Image = CType(resources.GetObject("CmdMup.Image"), System.Drawing.Image)
        Me.CmdMup.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CmdMup.ImageTransparentColor = System.Drawing.Color.White
        Me.CmdMup.Name = "CmdMup"
        Me.CmdMup.Size = New System.Drawing.Size(22, 20)
        Me.CmdMup.Text = "Move Up"
        '
        'CmdMdn
        '
        Me.CmdMdn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CmdMdn.Image = CType(resources.GetObject("CmdMdn.Image"), System.Drawing.Image)
        Me.CmdMdn.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CmdMdn.ImageTransparentColor = System.Drawing.Color.White
        Me.CmdMdn.Name = "CmdMdn"
        Me.CmdMdn.Size = New System.Drawing.Size(22, 20)
        Me.CmdMdn.Text = "Move Down"
        '
        'StartStop
        '
        Me.StartStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StartStop.AutoSize = True
        Me.StartStop.Location = New System.Drawing.Point(3, 294)
        Me.StartStop.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.StartStop.Name = "StartStop"
        Me.StartStop.Size = New System.Drawing.Size(93, 24)
        Me.StartStop.TabIndex = 2
        Me.StartStop.Text = "Start"
        Me.StartStop.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.AutoSize = True
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(3, 349)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 1, 3, 0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(93, 24)
        Me.Cancel.TabIndex = 4
        Me.Cancel.Text = "Exit"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Help
        '
        Me.Help.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Help.AutoSize = True
        Me.Help.Location = New System.Drawing.Point(3, 322)
        Me.Help.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(93, 24)
        Me.Help.TabIndex = 3
        Me.Help.Text = "Help"
        Me.Help.UseVisualStyleBackColor = True
        '
        'Status
        '
        Me.Status.AutoSize = False
        Me.Status.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OvrBar})
        Me.Status.Location = New System.Drawing.Point(3, 576)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(778, 16)
        Me.Status.SizingGrip = False
        Me.Status.TabIndex = 19
        Me.Status.Text = "StatusStrip1"
        '
        'OvrBar
        '
        Me.OvrBar.AutoSize = False
        Me.OvrBar.Margin = New System.Windows.Forms.Padding(1, 6, 1, 0)
        Me.OvrBar.Name = "OvrBar"
        Me.OvrBar.Size = New System.Drawing.Size(450, 10)
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 99.0!))
        Me.FrmLyo.Controls.Add(Me.ProLyo, 1, 1)
        Me.FrmLyo.Controls.Add(Me.BotPan, 0, 2)
        Me.FrmLyo.Controls.Add(Me.PrcFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.DwgLst, 0, 0)
        Me.FrmLyo.Location = New System.Drawing.Point(3, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(778, 573)
        Me.FrmLyo.TabIndex = 21
        '
        'ProLyo
        '
        Me.ProLyo.AutoSize = True
        Me.ProLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ProLyo.ColumnCount = 1
        Me.ProLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ProLyo.Controls.Add(Me.DwgVer, 0, 2)
        Me.ProLyo.Controls.Add(Me.StartStop, 0, 3)
        Me.ProLyo.Controls.Add(Me.Help, 0, 4)
        Me.ProLyo.Controls.Add(Me.Cancel, 0, 5)
        Me.ProLyo.Controls.Add(Me.CmdFrm, 0, 0)
        Me.ProLyo.Controls.Add(Me.DwgLab, 0, 1)
        Me.ProLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProLyo.Location = New System.Drawing.Point(679, 174)
        Me.ProLyo.Margin = New System.Windows.Forms.Padding(0)
        Me.ProLyo.Name = "ProLyo"
        Me.ProLyo.RowCount = 6
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ProLyo.Size = New System.Drawing.Size(99, 373)
        Me.ProLyo.TabIndex = 22
        '
        'DwgVer
        '
        Me.DwgVer.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DwgVer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DwgVer.FormattingEnabled = True
        Me.DwgVer.Location = New System.Drawing.Point(3, 270)
        Me.DwgVer.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.DwgVer.Name = "DwgVer"
        Me.DwgVer.Size = New System.Drawing.Size(93, 21)
        Me.DwgVer.TabIndex = 22
        '
        'DwgLab
        '
        Me.DwgLab.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DwgLab.Location = New System.Drawing.Point(3, 256)
        Me.DwgLab.Name = "DwgLab"
        Me.DwgLab.Size = New System.Drawing.Size(93, 13)
        Me.DwgLab.TabIndex = 99
        Me.DwgLab.Text = "Save As Version:"
        Me.DwgLab.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BotPan
        '
        Me.FrmLyo.SetColumnSpan(Me.BotPan, 2)
        Me.BotPan.Controls.Add(Me.BotLyo)
        Me.BotPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BotPan.Location = New System.Drawing.Point(0, 547)
        Me.BotPan.Margin = New System.Windows.Forms.Padding(0)
        Me.BotPan.Name = "BotPan"
        Me.BotPan.Size = New System.Drawing.Size(778, 26)
        Me.BotPan.TabIndex = 0
        '
        'BotLyo
        '
        Me.BotLyo.AutoSize = True
        Me.BotLyo.ColumnCount = 3
        Me.BotLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BotLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BotLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BotLyo.Controls.Add(Me.DwgBak, 0, 0)
        Me.BotLyo.Controls.Add(Me.CreLog, 2, 0)
        Me.BotLyo.Controls.Add(Me.PreDat, 1, 0)
        Me.BotLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BotLyo.Location = New System.Drawing.Point(0, 0)
        Me.BotLyo.Name = "BotLyo"
        Me.BotLyo.RowCount = 1
        Me.BotLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BotLyo.Size = New System.Drawing.Size(778, 26)
        Me.BotLyo.TabIndex = 22
        '
        'CreLog
        '
        Me.CreLog.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CreLog.AutoSize = True
        Me.CreLog.Location = New System.Drawing.Point(300, 4)
        Me.CreLog.Name = "CreLog"
        Me.CreLog.Size = New System.Drawing.Size(108, 17)
        Me.CreLog.TabIndex = 21
        Me.CreLog.Text = "Create Log File(s)"
        Me.CreLog.UseVisualStyleBackColor = True
        '
        'PrcFrm
        '
        Me.PrcFrm.Controls.Add(Me.TabCon)
        Me.PrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcFrm.Location = New System.Drawing.Point(3, 177)
        Me.PrcFrm.Name = "PrcFrm"
        Me.PrcFrm.Padding = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.PrcFrm.Size = New System.Drawing.Size(673, 367)
        Me.PrcFrm.TabIndex = 1
        Me.PrcFrm.TabStop = False
        Me.PrcFrm.Text = "Processes && Settings"
        '
        'DwgLst
        '
        Me.FrmLyo.SetColumnSpan(Me.DwgLst, 2)
        Me.DwgLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DwgLst.Location = New System.Drawing.Point(3, 3)
        Me.DwgLst.Name = "DwgLst"
        Me.DwgLst.Size = New System.Drawing.Size(772, 174)
        Me.DwgLst.TabIndex = 23
        '
        'RedPos
        '
        Me.RedPos.CheckOnClick = True
        Me.RedPos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RedPos.Image = CType(resources.GetObject("RedPos.Image"), System.Drawing.Image)
        Me.RedPos.ImageTransparentColor = System.Drawing.Color.White
        Me.RedPos.Name = "RedPos"
        Me.RedPos.Size = New System.Drawing.Size(23, 22)
        Me.RedPos.Text = "Preserve Positions"
        '
        'DwgProcess
        '
        Me.AcceptButton = Me.StartStop
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(784, 595)
        Me.Controls.Add(Me.FrmLyo)
        Me.Controls.Add(Me.Status)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(800, 625)
        Me.Name = "DwgProcess"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Drawing "
        Me.TabCon.ResumeLayout(False)
        Me._Blocks.ResumeLayout(False)
        Me.BlkLyo.ResumeLayout(False)
        Me.BlkLyo.PerformLayout()
        Me.BlkCntBar.ResumeLayout(False)
        Me.BlkCntBar.PerformLayout()
        Me.BlkResBar.ResumeLayout(False)
        Me.BlkResBar.PerformLayout()
        CType(Me.BlocksDetGrd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BlocksCntGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me._Delete.ResumeLayout(False)
        Me.DelFrm.ResumeLayout(False)
        Me.DelLyo.ResumeLayout(False)
        Me.DelLyo.PerformLayout()
        Me.DelBar.ResumeLayout(False)
        Me.DelBar.PerformLayout()
        Me._Extract.ResumeLayout(False)
        Me._Extract.PerformLayout()
        Me.ExtractLayout0.ResumeLayout(False)
        Me.ExtractLayout0.PerformLayout()
        Me.ExtRes.ResumeLayout(False)
        Me.ExtRes.PerformLayout()
        Me.ExtractLayout1.ResumeLayout(False)
        Me.ExtractLayout1.PerformLayout()
        Me.ExtPrp.ResumeLayout(False)
        Me.ExtPrp.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ExtObj.ResumeLayout(False)
        Me.ExtObj.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me._Layer.ResumeLayout(False)
        Me.LayerLayout.ResumeLayout(False)
        CType(Me.LayerPrcGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me._PropSet.ResumeLayout(False)
        Me.PrpLyo.ResumeLayout(False)
        Me.PrpLyo.PerformLayout()
        CType(Me.PrpGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PrpBar.ResumeLayout(False)
        Me.PrpBar.PerformLayout()
        CType(Me.PrpDat, System.ComponentModel.ISupportInitialize).EndInit()
        Me._Purge.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.PurTbl.ResumeLayout(False)
        Me.PurTbl.PerformLayout()
        Me.DicPan.ResumeLayout(False)
        Me.DicLyo.ResumeLayout(False)
        Me.DicLyo.PerformLayout()
        Me.GrpPan.ResumeLayout(False)
        Me.GrpPan.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.Frame8.ResumeLayout(False)
        Me.Frame8.PerformLayout()
        Me._Redefine.ResumeLayout(False)
        Me._Redefine.PerformLayout()
        CType(Me.RedGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RedBar.ResumeLayout(False)
        Me.RedBar.PerformLayout()
        Me._Rename.ResumeLayout(False)
        Me.RenameLayout.ResumeLayout(False)
        CType(Me.RenGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me._Repath.ResumeLayout(False)
        Me.RepathLayout.ResumeLayout(False)
        CType(Me.RepathPrcGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me._Replace.ResumeLayout(False)
        Me.ReplaceLayout.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        CType(Me.ReplaceRepGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.AssignLayout.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        CType(Me.ReplaceFndGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SetVar.ResumeLayout(False)
        Me._SetVar.PerformLayout()
        CType(Me.VarGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.VarBar.ResumeLayout(False)
        Me.VarBar.PerformLayout()
        Me._States.ResumeLayout(False)
        Me._States.PerformLayout()
        CType(Me.StaGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StaBar.ResumeLayout(False)
        Me.StaBar.PerformLayout()
        Me._Tables.ResumeLayout(False)
        Me._Tables.PerformLayout()
        CType(Me.TablesResGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TblBar.ResumeLayout(False)
        Me.TblBar.PerformLayout()
        Me.CmdFrm.ResumeLayout(False)
        Me.CmdFrm.PerformLayout()
        Me.CmdLyo.ResumeLayout(False)
        Me.CmdLyo.PerformLayout()
        Me.CmdBar.ResumeLayout(False)
        Me.CmdBar.PerformLayout()
        Me.Status.ResumeLayout(False)
        Me.Status.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ProLyo.ResumeLayout(False)
        Me.ProLyo.PerformLayout()
        Me.BotPan.ResumeLayout(False)
        Me.BotPan.PerformLayout()
        Me.BotLyo.ResumeLayout(False)
        Me.BotLyo.PerformLayout()
        Me.PrcFrm.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

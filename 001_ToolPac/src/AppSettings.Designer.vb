Partial Class AppSettings
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabCon As System.Windows.Forms.TabControl
    Friend WithEvents PagGeneral As System.Windows.Forms.TabPage
    Friend WithEvents PagBlock As System.Windows.Forms.TabPage
    Friend WithEvents BtnLyo As TableLayoutPanel
    Public WithEvents Accept As Button
    Public WithEvents Cancel As Button
    Public WithEvents ShoHlp As Button
    Public WithEvents StaFrm As System.Windows.Forms.GroupBox
    Public WithEvents DwgLsp As System.Windows.Forms.CheckBox
    Public WithEvents LodQks As System.Windows.Forms.CheckBox
    Public WithEvents HtmFrm As System.Windows.Forms.GroupBox
    Public WithEvents HtmPad As System.Windows.Forms.ComboBox
    Public WithEvents HtmFnt As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents IntFrm As System.Windows.Forms.GroupBox
    Public WithEvents IntDat As System.Windows.Forms.CheckBox
    Public WithEvents CsvChr As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents FltFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PagDraw As System.Windows.Forms.TabPage
    Friend WithEvents PagLayer As System.Windows.Forms.TabPage
    Friend WithEvents PagReactors As System.Windows.Forms.TabPage
    Friend WithEvents PagVariables As System.Windows.Forms.TabPage
    Public WithEvents Frame14 As System.Windows.Forms.GroupBox
    Public WithEvents BlockPrompt As System.Windows.Forms.CheckBox
    Public WithEvents BlkHor As System.Windows.Forms.TextBox
    Public WithEvents BlkVer As System.Windows.Forms.TextBox
    Public WithEvents BlkElv As System.Windows.Forms.TextBox
    Public WithEvents BlkRot As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Frame10 As System.Windows.Forms.GroupBox
    Public WithEvents WipSel As Button
    Public WithEvents WipImg As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents LeaFrm As System.Windows.Forms.GroupBox
    Public WithEvents LeaGrp As System.Windows.Forms.CheckBox
    Public WithEvents LeaBub As System.Windows.Forms.TextBox
    Public WithEvents LeaArr As System.Windows.Forms.TextBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Frame16 As System.Windows.Forms.GroupBox
    Public WithEvents Frame17 As System.Windows.Forms.GroupBox
    Public WithEvents LeaPrx As System.Windows.Forms.TextBox
    Public WithEvents LeaPry As System.Windows.Forms.TextBox
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Frame18 As System.Windows.Forms.GroupBox
    Public WithEvents DisSuf As System.Windows.Forms.TextBox
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents IsoFrm As System.Windows.Forms.GroupBox
    Public WithEvents LitFrm As System.Windows.Forms.GroupBox
    Public WithEvents LayLit As System.Windows.Forms.CheckBox
    Public WithEvents CmdFrm As System.Windows.Forms.GroupBox
    Public WithEvents CmdTog As System.Windows.Forms.CheckBox
    Public WithEvents SnkFrm As System.Windows.Forms.GroupBox
    Public WithEvents ReaAutSnk As System.Windows.Forms.CheckBox
    Public WithEvents ReaAutSol As System.Windows.Forms.CheckBox
    Public WithEvents ReaAutImg As System.Windows.Forms.CheckBox
    Public WithEvents ReaAutHat As System.Windows.Forms.CheckBox
    Public WithEvents SwtFrm As System.Windows.Forms.GroupBox
    Public WithEvents ReaLayOut As System.Windows.Forms.CheckBox
    Public WithEvents ReaLayEnd As System.Windows.Forms.CheckBox
    Public WithEvents ReaLayBeg As System.Windows.Forms.CheckBox
    Public WithEvents OthFrm As System.Windows.Forms.GroupBox
    Public WithEvents ReaSavPur As System.Windows.Forms.CheckBox
    Public WithEvents ReaZomExt As System.Windows.Forms.CheckBox
    Public WithEvents ReaLogMod As System.Windows.Forms.CheckBox
    Public WithEvents CntFrm As System.Windows.Forms.GroupBox
    Public WithEvents ReaSavDwg As System.Windows.Forms.CheckBox
    Public WithEvents ReaSavCnt As System.Windows.Forms.TextBox
    Public WithEvents Label30 As System.Windows.Forms.Label
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents LodVar As System.Windows.Forms.CheckBox
    Friend WithEvents LayOff As System.Windows.Forms.RadioButton
    Friend WithEvents LayFrz As System.Windows.Forms.RadioButton
    Friend WithEvents HtmLyo As TableLayoutPanel
    Friend WithEvents InsertLayout As TableLayoutPanel
    Friend WithEvents LeaLyo As TableLayoutPanel
    Friend WithEvents LeaAli As RadioButton
    Friend WithEvents LeaHor As RadioButton
    Friend WithEvents LeaPreLayout As TableLayoutPanel
    Friend WithEvents FltLyo As TableLayoutPanel
    Friend WithEvents FltCpy As RadioButton
    Friend WithEvents FltDro As RadioButton
    Friend WithEvents FltRec As RadioButton
    Friend WithEvents VarGrd As DataGridView
    Friend WithEvents VarBar As ToolStrip
    Friend WithEvents VarAdd As ToolStripButton
    Friend WithEvents VarDel As ToolStripButton
    Friend WithEvents VarSrt As ToolStripButton
    Friend WithEvents VarOne As ToolStripSeparator
    Friend WithEvents VarGet As ToolStripButton
    Friend WithEvents VarTwo As ToolStripSeparator
    Friend WithEvents VarPrt As ToolStripButton
    Friend WithEvents ReaWrn As Label
    'Written from the controls this form's code reads and the settings it saves: one tab page per
    'settings group, named as AppSupport.FrmOpt selects them.
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        DwgLsp = Chk("Load ToolPac LISP in every drawing") : LodQks = Chk("Load QuickKeys at startup")
        HtmFnt = New ComboBox() : HtmPad = New ComboBox() : HtmSiz = New ComboBox() : HtmBrd = Chk("Table border")
        HtmPad.Items.AddRange(Enumerable.Range(0, 21).Select(Function(i) i.ToString()).ToArray())
        HtmSiz.Items.AddRange(New Object() {"1 (8 pt)", "2 (10 pt)", "3 (12 pt)", "4 (14 pt)", "5 (18 pt)", "6 (24 pt)", "7 (36 pt)"})
        IntDat = Chk("Validate CAD data integrity") : CsvChr = New TextBox() With {.Width = 40}
        FltCpy = Opt("Copy") : FltDro = Opt("Drop") : FltRec = Opt("Record")
        LnkLok = Chk("Lock linked objects") : LnkRel = Chk("Relative paths") : LnkUpd = Chk("Update links on open")
        BlockPrompt = Chk("Prompt for scale and rotation")
        BlkHor = New TextBox() : BlkVer = New TextBox() : BlkElv = New TextBox() : BlkRot = New TextBox()
        LeaGrp = Chk("Group leader objects") : LeaHor = Opt("Horizontal tail") : LeaAli = Opt("Aligned tail")
        LeaBub = New TextBox() : LeaArr = New TextBox() : LeaPrx = New TextBox() : LeaPry = New TextBox()
        DisSuf = New TextBox() : WipImg = New TextBox() With {.Width = 250} : WipSel = New Button() With {.Text = "...", .Width = 30}
        LayFrz = Opt("Freeze") : LayOff = Opt("Off") : LayLit = Chk("Lite objects on isolated layers")
        CmdTog = Chk("Command layers on")
        CmdAdd = New ToolStripButton("Add") : CmdDel = New ToolStripButton("Delete") : CmdOne = New ToolStripSeparator() : CmdClr = New ToolStripButton("Clear")
        CmdBar = New ToolStrip(New ToolStripItem() {CmdAdd, CmdDel, CmdOne, CmdClr})
        PatNam = New DataGridViewTextBoxColumn() With {.Name = "PatNam", .HeaderText = "Command"}
        LayNam = New DataGridViewTextBoxColumn() With {.Name = "LayNam", .HeaderText = "Layer"}
        CmdGrd = New DataGridView() With {.Width = 420, .Height = 200}
        CmdGrd.Columns.AddRange(PatNam, LayNam)
        ReaAutSnk = Chk("Sink images") : ReaAutSol = Chk("Sink solids") : ReaAutImg = Chk("Images to back") : ReaAutHat = Chk("Hatches to back")
        ReaBlkDuo = Chk("Block duplicates (overwrite)") : ReaBlkDus = Chk("Block duplicates (use)") : ReaUpdMtx = Chk("Update MText links")
        ReaLayOut = Chk("Layout switch") : ReaLayBeg = Chk("Layer at command start") : ReaLayEnd = Chk("Layer at command end")
        ReaSavPur = Chk("Purge on save") : ReaZomExt = Chk("Zoom extents on save") : ReaLogMod = Chk("Log modifications")
        ReaSavDwg = Chk("Save drawing after") : ReaSavCnt = New TextBox() With {.Width = 50}
        ReaWrn = New Label() With {.AutoSize = True, .Text = "Reactor changes take effect after restarting the program."}
        LodVar = Chk("Load variables in every drawing")
        VarAdd = New ToolStripButton("Add") : VarDel = New ToolStripButton("Delete") : VarOne = New ToolStripSeparator()
        VarSrt = New ToolStripButton("Sort") : VarTwo = New ToolStripSeparator() : VarGet = New ToolStripButton("Get") : VarPrt = New ToolStripButton("Print")
        VarBar = New ToolStrip(New ToolStripItem() {VarAdd, VarDel, VarOne, VarSrt, VarTwo, VarGet, VarPrt})
        _Variable = New DataGridViewComboBoxColumn() With {.Name = "_Variable", .HeaderText = "Variable"}
        _Value = New DataGridViewTextBoxColumn() With {.Name = "_Value", .HeaderText = "Value"}
        VarGrd = New DataGridView() With {.Width = 420, .Height = 250}
        VarGrd.Columns.AddRange(_Variable, _Value)
        HovIni = Chk("Hover on at startup")
        HovLst = New ListBox() With {.Height = 200}
        HovLst.Items.AddRange(New Object() {"Arc", "Circle", "3DFace", "Image", "Insert", "Line", "Mtext", "Point", "Polyline",
                                            "Polyline2d", "Polyline3d", "Section", "Solid3d", "Spline", "Table", "Text", "Viewport"})
        HovFld = New ListBox() With {.Height = 150} : HovPst = New Button() With {.Text = "Paste"}
        HovEdt = New TextBox() With {.Multiline = True, .Width = 250, .Height = 80}
        HovNes = Opt("Nested") : HovPri = Opt("Primary") : HovSep = New TextBox() With {.Width = 40}
        Accept = New Button() With {.Text = "OK"} : Cancel = New Button() With {.Text = "Cancel"} : ShoHlp = New Button() With {.Text = "Help"}

        StaFrm = Grp("Startup", DwgLsp, LodQks)
        Label1 = Lbl("Font") : Label2 = Lbl("Padding") : Label16 = Lbl("Size")
        HtmFrm = Grp("HTML export", Row(Label1, HtmFnt), Row(Label2, HtmPad), Row(Label16, HtmSiz), HtmBrd)
        Label5 = Lbl("CSV separator")
        IntFrm = Grp("Data export", IntDat, Row(Label5, CsvChr))
        FltFrm = Grp("Filter method", FltCpy, FltDro, FltRec)
        DocFrm = Grp("Document links", LnkLok, LnkRel, LnkUpd)
        Label7 = Lbl("X scale") : Label8 = Lbl("Y scale") : Label9 = Lbl("Z scale") : Label10 = Lbl("Rotation")
        Frame14 = Grp("Block insertion", BlockPrompt, Row(Label7, BlkHor), Row(Label8, BlkVer), Row(Label9, BlkElv), Row(Label10, BlkRot))
        Label11 = Lbl("Bubble scale") : Label12 = Lbl("Arrow scale")
        LeaFrm = Grp("Leaders", LeaGrp, LeaHor, LeaAli, Row(Label11, LeaBub), Row(Label12, LeaArr))
        Label13 = Lbl("Easting prefix") : Label14 = Lbl("Northing prefix")
        Frame17 = Grp("Coordinate labels", Row(Label13, LeaPrx), Row(Label14, LeaPry))
        Label15 = Lbl("Distance suffix")
        Frame18 = Grp("Distance labels", Row(Label15, DisSuf))
        Label6 = Lbl("Wipeout image")
        Frame10 = Grp("Wipeout", Row(Label6, WipImg, WipSel))
        IsoFrm = Grp("Isolate method", LayFrz, LayOff)
        LitFrm = Grp("Lite", LayLit)
        CmdFrm = Grp("Command layers", CmdTog, CmdBar, CmdGrd)
        SnkFrm = Grp("Draw order", ReaAutSnk, ReaAutSol, ReaAutImg, ReaAutHat)
        DatFrm = Grp("Data", ReaBlkDuo, ReaBlkDus, ReaUpdMtx)
        SwtFrm = Grp("Layer switch", ReaLayOut, ReaLayBeg, ReaLayEnd)
        OthFrm = Grp("Other", ReaSavPur, ReaZomExt, ReaLogMod)
        Label30 = Lbl("every") : Label31 = Lbl("commands")
        CntFrm = Grp("Command count", Row(ReaSavDwg, Label30, ReaSavCnt, Label31))
        ObjFrm = Grp("Object", HovLst)
        FldFrm = Grp("Fields", HovFld, HovPst, HovEdt)
        Label3 = Lbl("Separator") : Label17 = Lbl("")
        OptFrm = Grp("Stacking", HovNes, HovPri, Row(Label3, HovSep, Label17))

        PagGeneral = Page("PagGeneral", "General", StaFrm, HtmFrm, IntFrm, FltFrm, DocFrm)
        PagBlock = Page("PagBlock", "Block", Frame14)
        PagDraw = Page("PagDraw", "Draw", LeaFrm, Frame17, Frame18, Frame10)
        PagLayer = Page("PagLayer", "Layer", IsoFrm, LitFrm, CmdFrm)
        PagReactors = Page("PagReactors", "Reactors", SnkFrm, DatFrm, SwtFrm, OthFrm, CntFrm, ReaWrn)
        PagVariables = Page("PagVariables", "Variables", LodVar, VarBar, VarGrd)
        PagHover = Page("PagHover", "Hover", HovIni, ObjFrm, FldFrm, OptFrm)
        TabCon = New TabControl() With {.Name = "TabCon", .Dock = DockStyle.Fill}
        TabCon.TabPages.AddRange(New TabPage() {PagGeneral, PagBlock, PagDraw, PagLayer, PagReactors, PagVariables, PagHover})
        BtnLyo = New TableLayoutPanel() With {.Dock = DockStyle.Bottom, .AutoSize = True, .ColumnCount = 3}
        BtnLyo.Controls.AddRange(New Control() {Accept, Cancel, ShoHlp})
        Controls.Add(TabCon)
        Controls.Add(BtnLyo)
        AcceptButton = Accept
        CancelButton = Cancel
        ClientSize = New Size(520, 560)
        Name = "AppSettings"
        Text = "ToolPac Settings"
    End Sub

    Private Shared Function Chk(text As String) As CheckBox
        Return New CheckBox() With {.Text = text, .AutoSize = True}
    End Function

    Private Shared Function Opt(text As String) As RadioButton
        Return New RadioButton() With {.Text = text, .AutoSize = True}
    End Function

    Private Shared Function Lbl(text As String) As Label
        Return New Label() With {.Text = text, .AutoSize = True}
    End Function

    Private Shared Function Row(ParamArray ctls As Control()) As FlowLayoutPanel
        Dim pan As New FlowLayoutPanel() With {.AutoSize = True, .WrapContents = False}
        pan.Controls.AddRange(ctls)
        Return pan
    End Function

    'Radio buttons in one group box exclude each other, as the code reading them expects.
    Private Shared Function Grp(text As String, ParamArray ctls As Control()) As GroupBox
        Dim box As New GroupBox() With {.Text = text, .AutoSize = True}
        Dim pan As New FlowLayoutPanel() With {.AutoSize = True, .FlowDirection = FlowDirection.TopDown, .Location = box.DisplayRectangle.Location}
        pan.Controls.AddRange(ctls)
        box.Controls.Add(pan)
        Return box
    End Function

    Private Shared Function Page(name As String, text As String, ParamArray ctls As Control()) As TabPage
        Dim tab As New TabPage(text) With {.Name = name}
        Dim pan As New FlowLayoutPanel() With {.FlowDirection = FlowDirection.TopDown, .Dock = DockStyle.Fill, .AutoScroll = True, .WrapContents = False}
        pan.Controls.AddRange(ctls)
        tab.Controls.Add(pan)
        Return tab
    End Function
End Class

' Runs the drawing-processor form in one of two modes, chosen by the shared FrmOpt value. When it
' names one tool, only that tool's tab is kept and the general options are locked for some tools;
' otherwise all tabs stay for the multi-command processor. Option states are read from the ToolPac
' registry sections on load and written back before each run and on close. StartStop_Click toggles
' PrcAct, clears earlier results, runs DoProcess and then fills the Blocks grids from BlocksCntDic
' and BlocksDatLst. The remaining handlers export, copy or save those results and edit the layer
' grid.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports System.IO

Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Colors

Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    Private Sub DwgVer_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' IsInit stays set until the end of MainForm_Load, so assigning DwgVer.Text from the
        ' registry there does not pop this warning; only a change the user makes after loading
        ' shows it.
        If IsInit Then Exit Sub
        ' Any format other than the "Current" entry, which MainForm_Load adds first, triggers the
        ' thumbnail warning.
        If Not DwgVer.Text = "Current" Then
            Dim Item As String = ""
            Item &= "Important Consideration" & vbCr
            Item &= vbCr
            Item &= "Depending on the CAD engine and version," & vbCr
            Item &= "if the designated save format is not set to" & vbCr
            Item &= "'Current', the drawing thumbnail preview" & vbCr
            Item &= "may be lost in the process of saving!" & vbCr
            MsgBox(Item, MsgBoxStyle.Information, "ToolPac Message")
        End If
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs)
        ' In single-tool mode the help page is named after the command that opened the form, read
        ' from CMDNAMES, so each tool gets its own page; the multi-command processor uses one
        ' fixed page.
        If IsValid(FrmOpt) Then
            Dim appCommand As String
            appCommand = Core.Application.GetSystemVariable("CMDNAMES")
            ShowHelp(ActEdt(), appCommand & ".htm")
        Else
            ShowHelp(ActEdt(), "DwgPrcMul.htm")
        End If
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) _
        Handles Me.FormClosing
        ' ParametersSave does not write DwgVer, so the save format is stored here and only on
        ' close.
        Call ParametersSave()
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "SavVer", DwgVer.Text)
        ' FrmOpt is shared state that decides the form's mode on load, so it is cleared once the
        ' form closes.
        FrmOpt = ""
    End Sub
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Works even when a child control has focus, because MainForm_Load sets KeyPreview.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If IsValid(FrmOpt) Then
            Dim SelTab As TabPage
            For Each SelTab In TabCon.TabPages
                ' A tab is kept when its caption equals FrmOpt; MainForm_Load later selects it by
                ' its Name, which is the same text with a leading underscore.
                If Not SelTab.Text = FrmOpt Then TabCon.TabPages.Remove(SelTab)
            Next
            Dim Appg As String = FrmOpt
            Select Case Appg
                ' These tools leave the general save options (backup, date, log, label, save
                ' format) disabled, so their settings in the registry stay as they were.
                Case "Blocks", "Extract", "Tables"
                    DwgBak.Enabled = False
                    PreDat.Enabled = False
                    CreLog.Enabled = False
                    DwgLab.Enabled = False
                    DwgVer.Enabled = False
            End Select
            TabCon.SelectedTab = TabCon.TabPages("_" & FrmOpt)
            Me.Text += FrmOpt
            ' In single-tool mode the command list holds only this tool and cannot be edited.
            CmdFrm.Enabled = False
            CmdLst.Items.Add(FrmOpt)
        Else
            Me.Text += "Processor"
        End If
        ' PrpFieldCheck is called with no sender before the saved options are loaded.
        Call PrpFieldCheck(Nothing, Nothing)
        Call ParametersLoad()
        RepObjTyp.Text = "*"
        StaCmd.Text = "Import"
        ' The general options are stored under AppGenSet; ParametersSave writes three of them
        ' back, and DwgVer is written in FormClosing.
        DwgBak.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "DwgBak", True), Boolean)
        PreDat.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "PreDat", False), Boolean)
        CreLog.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "CreLog", False), Boolean)
        DwgVer.Items.Add("Current")
        ' "Current" always comes first, ahead of the formats SaveFormats reports for the active
        ' editor.
        DwgVer.Items.AddRange(SaveFormats(ActEdt()).ToArray)
        ' If the saved format is not in the list, the combo box just shows that text without
        ' selecting an item.
        DwgVer.Text = CType(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "SavVer", "Current"), String)
        Me.KeyPreview = True
        OvrBar.Value = 0
        ' Clearing IsInit last lets the change handlers act only on user input from here on.
        IsInit = False
    End Sub

    Private Sub MainForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Keeps the progress bar 6 pixels narrower than the status strip, so it tracks the form's
        ' width.
        OvrBar.Width = Status.Width - 6
    End Sub

    ''' <summary>
    ''' Each control is paired with a registry key of the same name, under DwgExt, DwgPur or DwgRed;
    ''' the last argument is the default used when no value has been stored yet. A new option has to
    ''' be added here and in ParametersSave with the same section and key.
    ''' </summary>
    Private Sub ParametersLoad()
        ExtTxt.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtTxt", True), Boolean)
        ExtMtx.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtMtx", True), Boolean)
        ExtAtt.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtAtt", True), Boolean)
        ExtDim.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtDim", False), Boolean)
        ExtLea.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtLea", False), Boolean)
        ExtTbl.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtTbl", False), Boolean)
        ExtTit.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtTit", False), Boolean)
        ExtSub.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtSub", False), Boolean)
        ExtAut.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtAut", False), Boolean)
        ExtKey.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtKey", False), Boolean)
        ExtCom.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtCom", False), Boolean)
        ExtLsb.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtLsb", False), Boolean)
        ExtRev.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtRev", False), Boolean)
        ExtCus.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtCus", False), Boolean)

        PurAid.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurAid", False), Boolean)
        PurAll.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurAll", False), Boolean)
        PurAnn.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurAnn", False), Boolean)
        PurBlk.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurBlk", False), Boolean)
        PurDic.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurDic", False), Boolean)
        PurDim.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurDim", False), Boolean)
        PurDot.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurDot", False), Boolean)
        ' The purge exclusion pattern is free text and defaults to "ACAD*,AcDb*".
        PurExc.Text = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurExc", "ACAD*,AcDb*"), String)
        PurGrp.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurGrp", False), Boolean)
        PurInc.Text = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurInc", ""), String)
        PurLay.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurLay", False), Boolean)
        PurLmn.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurLmn", False), Boolean)
        PurLtp.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurLtp", False), Boolean)
        PurPcf.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurPcf", False), Boolean)
        PurSpc.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurSpc", True), Boolean)
        PurSty.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurSty", False), Boolean)
        PurUcs.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurUcs", False), Boolean)
        PurVue.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurVue", False), Boolean)
        PurEmp.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurEmp", True), Boolean)
        PurZer.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurZer", False), Boolean)
        PurFlt.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurFlt", False), Boolean)
        PurSta.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurSta", False), Boolean)
        PurBla.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurBla", False), Boolean)
        PurDep.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurDep", False), Boolean)

        RedIns.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgRed", "RedIns", False), Boolean)
        RedPos.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgRed", "RedPos", False), Boolean)
        RedWid.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", "DwgRed", "RedWid", False), Boolean)
    End Sub
    ''' <summary>
    ''' Mirrors ParametersLoad key for key, and also writes the three AppGenSet checkboxes that
    ''' MainForm_Load reads. It runs before each run and again on close.
    ''' </summary>
    Private Sub ParametersSave()
        SupExtRegistry.RegPutValue("ToolPac", "DwgExt", "ExtTxt", ExtTxt.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgExt", "ExtMtx", ExtMtx.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgExt", "ExtAtt", ExtAtt.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgExt", "ExtDim", ExtDim.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgExt", "ExtLea", ExtLea.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgExt", "ExtTbl", ExtTbl.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgExt", "ExtTit", ExtTit.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgExt", "ExtSub", ExtSub.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgExt", "ExtAut", ExtAut.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgExt", "ExtKey", ExtKey.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgExt", "ExtCom", ExtCom.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgExt", "ExtLsb", ExtLsb.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgExt", "ExtRev", ExtRev.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgExt", "ExtCus", ExtCus.Checked)

        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurAid", PurAid.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurAll", PurAll.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurAnn", PurAnn.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurBlk", PurBlk.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurDic", PurDic.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurDim", PurDim.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurDot", PurDot.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurExc", PurExc.Text)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurGrp", PurGrp.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurInc", PurInc.Text)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurLay", PurLay.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurLmn", PurLmn.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurLtp", PurLtp.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurPcf", PurPcf.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurSpc", PurSpc.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurSty", PurSty.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurUcs", PurUcs.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurVue", PurVue.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurEmp", PurEmp.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurZer", PurZer.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurFlt", PurFlt.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurSta", PurSta.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurBla", PurBla.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgPur", "PurDep", PurDep.Checked)

        SupExtRegistry.RegPutValue("ToolPac", "DwgRed", "RedIns", RedIns.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgRed", "RedPos", RedPos.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "DwgRed", "RedWid", RedWid.Checked)

        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "DwgBak", DwgBak.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "PreDat", PreDat.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "CreLog", CreLog.Checked)
    End Sub
    Private Sub StartStop_Click(sender As Object, e As System.EventArgs)
        ' The same button both starts and stops. The Else branch runs when the button is clicked
        ' while PrcAct is set, which can only happen if messages are pumped while DoProcess runs.
        ' That branch just clears the flag and restores the caption.
        If PrcAct = False Then
            ' Options are saved before the run, so the stored state matches what was used even if
            ' the application ends during processing.
            Call ParametersSave()
            Dim CanBeDone As Boolean = True
            Dim Appg As String = FrmOpt
            ' Only the grid-driven tools are checked for input; for any other FrmOpt value,
            ' including the multi-command mode, CanBeDone stays true.
            Select Case Appg
                Case "Rename"
                    If RenGrd.RowCount = 0 Then CanBeDone = False
                Case "Repath"
                    If RepathPrcGrd.RowCount = 0 Then CanBeDone = False
                Case "Replace"
                    If ReplaceData.Count = 0 Then CanBeDone = False
                Case "SetVar"
                    If VarGrd.RowCount = 0 Then CanBeDone = False
                Case "States"
                    If StaGrd.RowCount = 0 Then CanBeDone = False
            End Select
            If CanBeDone Then
                ' Results from the previous run are cleared in every mode, not only for the tool
                ' that is about to run.
                BlocksCntDic.Clear()
                BlocksDatLst.Clear()
                BlocksCntGrd.Rows.Clear()
                BlocksDetGrd.Columns.Clear()
                BlocksDetGrd.Rows.Clear()
                ExtractResults.Clear()
                StartStop.Text = "Stop"
                TablesDatLst.Clear()
                TablesResGrd.Rows.Clear()
                PrcAct = True
                ' Lets the "Stop" caption paint before the long DoProcess call ties up the UI
                ' thread.
                DoEvents()
                Call DoProcess()
                ' Only the Blocks tool builds its result grids after the run; BlocksDetSel stays
                ' disabled until that first happens.
                If FrmOpt = "Blocks" Then
                    Call BlocksFinalize()
                    BlocksDetSel.Enabled = True
                End If
                TablesObjTyp.Enabled = True
                StartStop.Text = "Start"
                PrcAct = False
                DoEvents()
            Else
                MsgBox("Nothing To Do", MsgBoxStyle.Exclamation)
            End If
        Else
            StartStop.Text = "Start"
            PrcAct = False
            DoEvents()
        End If
    End Sub

    Private Sub TabCon_Selecting(sender As Object, e As TabControlCancelEventArgs)
        If e.TabPage.Text = "SetVar" Then
            If VarFil = False Then
                ' The variable list is filled the first time the SetVar tab is selected and only
                ' once, since VarFil blocks refilling and so prevents duplicate names. Read-only
                ' variables are left out because they cannot be set.
                Dim AllVars As DataGridViewComboBoxColumn = CType(VarGrd.Columns.Item("VarNam"), DataGridViewComboBoxColumn)
                For Each SelVar As KeyValuePair(Of String, DwgVariables.VariableProperties) In DwgVariables.GetDbsVarNames()
                    If SelVar.Value.RedOnl = False Then
                        AllVars.Items.Add(SelVar.Key)
                    End If
                Next
                VarFil = True
            End If
        End If
    End Sub
    Private Sub BlocksFinalize()
        'Presenting Count Results
        BlocksCntGrd.Rows.Clear()
        ' BlocksCntDic maps each block name to its count, giving one grid row per name.
        For Each BlkNamCntPad As KeyValuePair(Of String, Integer) In BlocksCntDic
            BlocksCntGrd.Rows.Add(BlkNamCntPad.Key, BlkNamCntPad.Value)
        Next
        ' Clearing CurrentCell leaves the grid with no highlighted cell.
        BlocksCntGrd.CurrentCell = Nothing
        'Presenting Details Results
        BlocksDetSel.Items.Clear()
        For Each Cade As String In BlocksDatLst
            ' Each BlocksDatLst entry holds one block record: the name, then ¦-separated
            ' property§value pairs. Only the name is used here, so that each block appears once in
            ' the selector.
            Dim Data() As String = Cade.Split(CType("¦", Char))
            If Not BlocksDetSel.Items.Contains(Data(0)) Then
                BlocksDetSel.Items.Add(Data(0))
            End If
        Next
        BlocksDetGrd.CurrentCell = Nothing
    End Sub
    Private Sub BlocksCntCpy_Click(sender As Object, e As EventArgs)
        Call SupExtDataGrid.Copy(BlocksCntGrd)
    End Sub
    Private Sub BlocksCntSav_Click(sender As Object, e As EventArgs)
        Call SupExtDataGrid.SendToFile(BlocksCntGrd)
    End Sub
    Private Sub BlocksCntPrt_Click(sender As Object, e As EventArgs)
        Call SupExtDataGrid.SendToBrowser(BlocksCntGrd)
    End Sub
    Private Sub BlocksCntTbl_Click(sender As Object, e As EventArgs)
        Call SupExtDataGrid.SendToTable(BlocksCntGrd)
    End Sub
    Private Sub BlocksCntExl_Click(sender As Object, e As EventArgs)
        Call SupExtDataGrid.SendToExcel(BlocksCntGrd, False)
    End Sub
    Private Sub BlocksCntWrd_Click(sender As Object, e As EventArgs)
        Call SupExtDataGrid.SendToWord(BlocksCntGrd, False)
    End Sub
    Private Sub BlocksDetSel_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' Rebuilds the detail grid for the selected block name. Columns are created the first time
        ' a property appears, so different records can add different columns. For example,
        ' "Door¦Layer§A-DOOR¦Width§900" gives a row with BlockName=Door, Layer=A-DOOR and
        ' Width=900. Layout is suspended so the grid is not laid out again for every cell.
        BlocksDetGrd.SuspendLayout()
        BlocksDetGrd.Rows.Clear()
        BlocksDetGrd.Columns.Clear()
        For Each Cade As String In BlocksDatLst
            Dim BloDat() As String = Cade.Split(CType("¦", Char))
            Dim BloNam As String = BloDat(0)
            If BloNam = BlocksDetSel.Text Then
                ' Column names get a leading underscore, while headers show the bare text.
                If Not BlocksDetGrd.Columns.Contains("_BlockName") Then
                    BlocksDetGrd.Columns.Add("_BlockName", "BlockName")
                    BlocksDetGrd.Columns(BlocksDetGrd.ColumnCount - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                End If
                BlocksDetGrd.Rows.Add()
                Dim RowNum As Integer = BlocksDetGrd.RowCount - 1
                BlocksDetGrd.Item("_BlockName", RowNum).Value = BlocksDetSel.Text
                ' Every segment after the name must contain a § separator, or BloCol(1) is out of
                ' range.
                For Ind As Short = 1 To CType(BloDat.Length - 1, Short)
                    Dim BloCol() As String = BloDat(Ind).Split(CType("§", Char))
                    Dim BloPro, BloVal As String
                    BloPro = BloCol(0)
                    BloVal = BloCol(1)
                    ' A property first seen in a later record gets a new column, and earlier rows
                    ' keep that cell empty.
                    If Not BlocksDetGrd.Columns.Contains("_" & BloPro) Then
                        BlocksDetGrd.Columns.Add("_" & BloPro, BloPro)
                        BlocksDetGrd.Columns(BlocksDetGrd.ColumnCount - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    End If
                    BlocksDetGrd.Item("_" & BloPro, RowNum).Value = BloVal
                Next
            End If
        Next
        BlocksDetGrd.ResumeLayout()
    End Sub
    Private Sub BlocksDetCpy_Click(sender As Object, e As EventArgs)
        Call SupExtDataGrid.Copy(BlocksDetGrd)
    End Sub
    Private Sub BlocksDetSav_Click(sender As Object, e As EventArgs)
        Call SupExtDataGrid.SendToFile(BlocksDetGrd)
    End Sub
    Private Sub BlocksDetPrt_Click(sender As Object, e As EventArgs)
        Call SupExtDataGrid.SendToBrowser(BlocksDetGrd)
    End Sub
    Private Sub BlocksDetTbl_Click(sender As Object, e As EventArgs)
        Call SupExtDataGrid.SendToTable(BlocksDetGrd)
    End Sub
    Private Sub BlocksDetExl_Click(sender As Object, e As EventArgs)
        Call SupExtDataGrid.SendToExcel(BlocksDetGrd, False)
    End Sub
    Private Sub BlocksDetWrd_Click(sender As Object, e As EventArgs)
        Call SupExtDataGrid.SendToWord(BlocksDetGrd, False)
    End Sub
    Private Sub DelBlkFld_TextChanged(sender As Object, e As EventArgs)
        ' Typing in the field ticks its toggle, so an edited value is used without a separate
        ' click.
        DelBlkTog.Checked = True
    End Sub

    Private Sub ExtractCopy_Click(sender As Object, e As EventArgs)
        ExtractResults.Copy()
    End Sub
    Private Sub ExtractSave_Click(sender As Object, e As EventArgs)

        Dim fd As SaveFileDialog = New SaveFileDialog()
        Dim strFileName As String

        fd.Filter = "Hypertext Markup Language (*.htm)|*.htm|" &
                    "Rich Text Format (*.rtf)|*.rtf|" &
                    "Plain Text Format (*.txt)|*.txt"
        ' FilterIndex counts from 1, so the dialog opens with Rich Text selected.
        fd.FilterIndex = 2
        fd.Title = "Save Document"

        If fd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            strFileName = fd.FileName

            If IsValid(strFileName) Then
                Dim appName, appContents As String
                ' The format comes from the extension of the chosen path, uppercased so any letter
                ' case matches. A name with any other extension writes nothing.
                appName = Path.GetExtension(strFileName).ToUpper

                Select Case appName
                    Case ".HTM"
                        ' HTML is made by converting the box's RTF and writing it out, replacing
                        ' any existing file because the append flag is False.
                        appContents = Rtf2Htm(ExtractResults.Rtf)
                        My.Computer.FileSystem.WriteAllText(strFileName, appContents, False)
                    Case ".RTF"
                        ExtractResults.SaveFile(strFileName, RichTextBoxStreamType.RichText)
                    Case ".TXT"
                        ExtractResults.SaveFile(strFileName, RichTextBoxStreamType.PlainText)
                End Select
            End If
        End If

    End Sub

    Private Sub LayerDatClr_Click(sender As Object, e As EventArgs)
        LayerPrcGrd.Rows.Clear()
    End Sub
    Private Sub LayerRowAdd_Click(sender As Object, e As EventArgs)
        ' Adds a blank row with seven empty cells.
        LayerPrcGrd.Rows.Add("", "", "", "", "", "", "")
    End Sub
    Private Sub LayerRowDel_Click(sender As Object, e As EventArgs)
        Call SupExtDataGrid.RowDelete(LayerPrcGrd)
    End Sub

End Class

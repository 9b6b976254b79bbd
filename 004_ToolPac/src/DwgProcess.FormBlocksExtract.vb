' Holds the event handlers for the drawing processor form, which runs either as a general
' processor or, when FrmOpt is set, as a single command that keeps only the matching tab. Option
' check boxes, the purge text patterns and the save format are read from the registry on load. The
' options go back to the registry when a run starts and when the form closes; the save format is
' written only on close. StartStop_Click clears earlier results, calls DoProcess, and for the
' Blocks command builds the result grids from BlocksCntDic and BlocksDatLst. Each BlocksDatLst
' entry is a string whose parts are split on "¦": part 0 is the block name, and each later part is
' a field name and value joined by "§". The flags IsInit, PrcAct and VarFil carry state between
' handlers.
Imports System.IO
Imports WinForms = System.Windows.Forms
Imports Autodesk.AutoCAD.Runtime
Imports ACAB = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class DwgProcess
	Inherits System.Windows.Forms.Form
	'
	Private Sub DwgVer_SelectedIndexChanged(sender As Object, e As EventArgs)
		'
		If IsInit Then Return
		'
		If DwgVer.Text = "Current" Then Return
		'
		Dim TxtMsg As String = ""
		'
		TxtMsg += "Important Consideration" + vbCr
		' The warning is built only for choices the user makes after loading. IsInit is cleared at
		' the end of MainForm_Load, so restoring the saved format from the registry there does not
		' raise this box.
		TxtMsg += vbCr
		TxtMsg += "Depending on the CAD engine and version," + vbCr
		TxtMsg += "if the designated save format is not set to" + vbCr
		TxtMsg += "'Current', the drawing thumbnail preview" + vbCr
		TxtMsg += "may be lost in the process of saving!" + vbCr
		'
		MsgBox(TxtMsg, MsgBoxStyle.Information, "ToolPac Message")
		'
	End Sub
	''' <summary>
	''' In single-command mode the help page is the running AutoCAD command name from CMDNAMES plus
	''' ".htm". In processor mode a fixed page is opened instead.
	''' </summary>
	Private Sub Help_Click(sender As Object, e As EventArgs)
		'
		If FrmOpt.IsValid Then
			'
			Dim CmdStr As String = CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CMDNAMES"))
			'
			SupExtEditor.ShowHelp(SupExtEditor.ActEdt, CmdStr + ".htm")
			'
		Else
			'
			SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "DwgPrcMul.htm")
			'
		End If
		'
	End Sub
	''' <summary>
	''' The save format is written here and not in ParametersSave, so it is stored only when the
	''' form closes, not when a run starts. FrmOpt is emptied after the settings are saved.
	''' </summary>
	Private Sub MainForm_FormClosing(sender As Object, e As WinForms.FormClosingEventArgs)
		'
		ParametersSave()
		'
		SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "SavVer", DwgVer.Text)
		'
		FrmOpt = ""
		'
	End Sub
	''' <summary>
	''' This works whichever control has focus, because MainForm_Load sets KeyPreview so the form
	''' sees key presses first.
	''' </summary>
	Private Sub MainForm_KeyDown(sender As Object, e As WinForms.KeyEventArgs)
		'
		If e.KeyCode = Keys.Escape Then Me.Close()
		'
	End Sub
	''' <summary>
	''' In single-command mode each tab whose Text differs from FrmOpt is removed, and the remaining
	''' tab is then selected by the key "_" plus FrmOpt. So each page's Text must equal the option
	''' name and its Name must be that name with a leading underscore. IsInit is cleared only as the
	''' last step, after DwgVer has been filled and set.
	''' </summary>
	Private Sub MainForm_Load(sender As Object, e As EventArgs)
		'
		If FrmOpt.IsValid Then
			'
			For Each TabPag As WinForms.TabPage In TabCon.TabPages
				'
				If TabPag.Text <> FrmOpt Then TabCon.TabPages.Remove(TabPag)
				'
			Next
			'
			Select Case FrmOpt
				'
			Case "Blocks", "Extract", "Tables"
				'
				DwgBak.Enabled = False
				' For the Blocks, Extract and Tables commands these general options are greyed
				' out. They still receive their registry values further down, and ParametersSave
				' still writes them back.
				PreDat.Enabled = False
				CreLog.Enabled = False
				DwgLab.Enabled = False
				DwgVer.Enabled = False
				'
			End Select
			'
			TabCon.SelectedTab = TabCon.TabPages("_" + FrmOpt)
			'
			Me.Text = Me.Text + FrmOpt
			'
			CmdFrm.Enabled = False
			'
			CmdLst.Items.Add(FrmOpt)
			'
		Else
			'
			Me.Text = Me.Text + "Processor"
			'
		End If
		'
		PrpFieldCheck(Nothing, Nothing)
		'
		ParametersLoad()
		'
		RepObjTyp.Text = "*"
		'
		StaCmd.Text = "Import"
		'
		DwgBak.Checked = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "DwgBak", True)
		PreDat.Checked = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "PreDat", False)
		CreLog.Checked = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "CreLog", False)
		'
		DwgVer.Items.Add("Current")
		'
		DwgVer.Items.AddRange(SupExtEditor.SaveFormats(SupExtEditor.ActEdt()).ToArray())
		'
		DwgVer.Text = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "SavVer", "Current")
		'
		Me.KeyPreview = True
		'
		OvrBar.Value = 0
		'
		IsInit = False
		'
	End Sub
	''' <summary>
	''' Keeps the progress bar six pixels narrower than the status strip as the form is resized.
	''' </summary>
	Private Sub MainForm_Resize(sender As Object, e As EventArgs)
		'
		OvrBar.Width = Status.Width - 6
		'
	End Sub
	''' <summary>
	''' Each key is named after its control, and ParametersSave writes exactly the same keys. A new
	''' option therefore needs a line in both methods, or its state will not survive between
	''' sessions. The last argument is the value used when nothing is stored; for example, PurSpc
	''' and PurEmp start checked and PurExc starts as "ACAD*,AcDb*".
	''' </summary>
	Private Sub ParametersLoad()
		'
		ExtTxt.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtTxt", True)
		ExtMtx.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtMtx", True)
		ExtAtt.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtAtt", True)
		ExtDim.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtDim", False)
		ExtLea.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtLea", False)
		ExtTbl.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtTbl", False)
		ExtTit.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtTit", False)
		ExtSub.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtSub", False)
		ExtAut.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtAut", False)
		ExtKey.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtKey", False)
		ExtCom.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtCom", False)
		ExtLsb.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtLsb", False)
		ExtRev.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtRev", False)
		ExtCus.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgExt", "ExtCus", False)
		'
		PurAid.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurAid", False)
		PurAll.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurAll", False)
		PurAnn.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurAnn", False)
		PurBlk.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurBlk", False)
		PurDic.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurDic", False)
		PurDim.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurDim", False)
		PurDot.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurDot", False)
		'
		PurExc.Text = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurExc", "ACAD*,AcDb*")
		'
		PurGrp.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurGrp", False)
		'
		PurInc.Text = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurInc", "")
		'
		PurLay.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurLay", False)
		PurLmn.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurLmn", False)
		PurLtp.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurLtp", False)
		PurPcf.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurPcf", False)
		PurSpc.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurSpc", True)
		PurSty.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurSty", False)
		PurUcs.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurUcs", False)
		PurVue.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurVue", False)
		PurEmp.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurEmp", True)
		'
		PurZer.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurZer", False)
		PurFlt.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurFlt", False)
		PurSta.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurSta", False)
		PurBla.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurBla", False)
		PurDep.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgPur", "PurDep", False)
		'
		RedIns.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgRed", "RedIns", False)
		RedPos.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgRed", "RedPos", False)
		RedWid.Checked = SupExtRegistry.RegGetValue("ToolPac", "DwgRed", "RedWid", False)
		'
	End Sub
	''' <summary>
	''' Mirrors ParametersLoad key for key and also stores the three general options. It runs from
	''' StartStop_Click before every run and from MainForm_FormClosing.
	''' </summary>
	Private Sub ParametersSave()
		'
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
		'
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
		'
		SupExtRegistry.RegPutValue("ToolPac", "DwgRed", "RedIns", RedIns.Checked)
		SupExtRegistry.RegPutValue("ToolPac", "DwgRed", "RedPos", RedPos.Checked)
		SupExtRegistry.RegPutValue("ToolPac", "DwgRed", "RedWid", RedWid.Checked)
		'
		SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "DwgBak", DwgBak.Checked)
		SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "PreDat", PreDat.Checked)
		SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "CreLog", CreLog.Checked)
		'
	End Sub
	''' <summary>
	''' PrcAct decides what a click does. When idle, the click saves options, checks that the chosen
	''' command has input, clears old results, runs DoProcess and restores the button. When a run is
	''' active, the click only clears PrcAct and resets the label. DoEvents after each change of
	''' PrcAct lets the button text repaint.
	''' </summary>
	Private Sub StartStop_Click(sender As Object, e As EventArgs)
		'
		If Not PrcAct Then
			'
			ParametersSave()
			'
			Dim ToDoing As Boolean = True
			'
			Select Case FrmOpt
				'
			Case "Rename"
				' Grid-driven commands need at least one row. For example, Rename with an empty
				' RenGrd shows "Nothing To Do" and runs nothing. Any other FrmOpt, including the
				' empty processor mode, always proceeds.
				If RenGrd.RowCount = 0 Then ToDoing = False
				'
			Case "Repath"
				If RepathPrcGrd.RowCount = 0 Then ToDoing = False
				'
			Case "Replace"
				' Replace is checked against the ReplaceData collection rather than against a grid
				' row count.
				If ReplaceData.Count = 0 Then ToDoing = False
				'
			Case "SetVar"
				If VarGrd.RowCount = 0 Then ToDoing = False
				'
			Case "States"
				If StaGrd.RowCount = 0 Then ToDoing = False
				'
			End Select
			'
			If ToDoing Then
				'
				BlocksCntDic.Clear()
				' Without these clears, a second run would add its counts and entries on top of
				' the previous run's results.
				BlocksDatLst.Clear()
				'
				BlocksCntGrd.Rows.Clear()
				' The detail columns are created from field names at display time, so they are
				' removed here along with the rows.
				BlocksDetGrd.Columns.Clear()
				BlocksDetGrd.Rows.Clear()
				'
				ExtractResults.Clear()
				'
				StartStop.Text = "Stop"
				'
				TablesDatLst.Clear()
				'
				TablesResGrd.Rows.Clear()
				'
				PrcAct = True
				'
				SupGenSystem.DoEvents()
				'
				DoProcess()
				'
				If FrmOpt = "Blocks" Then
					'
					BlocksFinalize()
					'
					BlocksDetSel.Enabled = True
					'
				End If
				'
				TablesObjTyp.Enabled = True
				'
				StartStop.Text = "Start"
				'
				PrcAct = False
				'
				SupGenSystem.DoEvents()
				'
			Else
				'
				MsgBox("Nothing To Do", MsgBoxStyle.Exclamation)
				'
			End If
			'
		Else
			'
			StartStop.Text = "Start"
			'
			PrcAct = False
			'
			SupGenSystem.DoEvents()
			'
		End If
		'
	End Sub
	''' <summary>
	''' The variable-name drop-down on the SetVar tab is filled the first time that tab is selected,
	''' with every database variable whose RedOnl flag is false. VarFil blocks the fill on later
	''' visits, which would otherwise add each name again.
	''' </summary>
	Private Sub TabCon_Selecting(sender As Object, e As WinForms.TabControlCancelEventArgs)
		'
		If e.TabPage.Text = "SetVar" Then
			'
			If VarFil Then Return
			'
			Dim VarTyp As WinForms.DataGridViewComboBoxColumn = VarGrd.Columns("VarNam")
			'
			For Each KeyPai As KeyValuePair(Of String, DwgVariables.VariableProperties) In DwgVariables.GetDbsVarNames
				'
				If Not KeyPai.Value.RedOnl Then VarTyp.Items.Add(KeyPai.Key)
				'
			Next
			'
			VarFil = True
			'
		End If
		'
	End Sub
	''' <summary>
	''' Fills the count grid with one row per BlocksCntDic entry, holding the name and the count.
	''' The detail selector receives each distinct block name from BlocksDatLst. For example, the
	''' entries "Door¦Width§900" and "Door¦Width§800" give the single choice "Door". Clearing
	''' CurrentCell leaves no cell highlighted.
	''' </summary>
	Private Sub BlocksFinalize()
		'
		BlocksCntGrd.Rows.Clear()
		'
		For Each KeyPai As KeyValuePair(Of String, Integer) In BlocksCntDic
			'
			BlocksCntGrd.Rows.Add({KeyPai.Key, KeyPai.Value})
			'
		Next
		'
		BlocksCntGrd.CurrentCell = Nothing
		'
		BlocksDetSel.Items.Clear()
		'
		For Each BlkIdx As String In BlocksDatLst
			'
			Dim BlkVal() As String = BlkIdx.Split("¦")
			'
			If Not BlocksDetSel.Items.Contains(BlkVal(0)) Then BlocksDetSel.Items.Add(BlkVal(0))
			'
		Next
		'
		BlocksDetGrd.CurrentCell = Nothing
		'
	End Sub
	''' <summary>
	''' This and the next five handlers pass the whole count grid to one SupExtDataGrid routine
	''' each: copy, file, browser, table, Excel and Word.
	''' </summary>
	Private Sub BlocksCntCpy_Click(sender As Object, e As EventArgs)
		'
		SupExtDataGrid.Copy(BlocksCntGrd)
		'
	End Sub
	Private Sub BlocksCntSav_Click(sender As Object, e As EventArgs)
		'
		SupExtDataGrid.SendToFile(BlocksCntGrd)
		'
	End Sub
	Private Sub BlocksCntPrt_Click(sender As Object, e As EventArgs)
		'
		SupExtDataGrid.SendToBrowser(BlocksCntGrd)
		'
	End Sub
	Private Sub BlocksCntTbl_Click(sender As Object, e As EventArgs)
		'
		SupExtDataGrid.SendToTable(BlocksCntGrd)
		'
	End Sub
	Private Sub BlocksCntExl_Click(sender As Object, e As EventArgs)
		'
		SupExtDataGrid.SendToExcel(BlocksCntGrd, False)
		'
	End Sub
	Private Sub BlocksCntWrd_Click(sender As Object, e As EventArgs)
		'
		SupExtDataGrid.SendToWord(BlocksCntGrd, False)
		'
	End Sub
	''' <summary>
	''' Rebuilds the detail grid with one row for each BlocksDatLst entry whose name matches the
	''' selection. A column is added the first time a field name is met, keyed as "_" plus the name.
	''' Entries that lack a field leave that cell empty. For example, "Door¦Width§900¦Tag§D1" gives
	''' a row with BlockName Door, Width 900 and Tag D1.
	''' </summary>
	Private Sub BlocksDetSel_SelectedIndexChanged(sender As Object, e As EventArgs)
		'
		BlocksDetGrd.SuspendLayout()
		'
		BlocksDetGrd.Rows.Clear()
		' Columns are dropped as well, because another block may carry a different set of fields.
		BlocksDetGrd.Columns.Clear()
		'
		For Each SelVal As String In BlocksDatLst
			'
			Dim SelStr() As String = SelVal.Split("¦")
			'
			If SelStr(0) = BlocksDetSel.Text Then
				'
				If Not BlocksDetGrd.Columns.Contains("_BlockName") Then
					'
					BlocksDetGrd.Columns.Add("_BlockName", "BlockName")
					'
					BlocksDetGrd.Columns(BlocksDetGrd.ColumnCount - 1).AutoSizeMode = WinForms.DataGridViewAutoSizeColumnMode.AllCells
					'
				End If
				'
				BlocksDetGrd.Rows.Add()
				'
				Dim BlkNdx As Integer = BlocksDetGrd.RowCount - 1
				'
				BlocksDetGrd("_BlockName", BlkNdx).Value = BlocksDetSel.Text
				'
				For BlkIdx As Int16 = 1 To SelStr.Length - 1
					'
					Dim TmpVal() As String = SelStr(BlkIdx).Split("§")
					'
					Dim FldNam As String = TmpVal(0)
					' Each field part must hold a name and a value joined by "§". Only the first
					' two pieces are read, so a value that itself contains "§" is cut off at that
					' character.
					Dim FldVal As String = TmpVal(1)
					'
					If Not BlocksDetGrd.Columns.Contains("_" + FldNam) Then
						'
						BlocksDetGrd.Columns.Add("_" + FldNam, FldNam)
						'
						BlocksDetGrd.Columns(BlocksDetGrd.ColumnCount - 1).AutoSizeMode = WinForms.DataGridViewAutoSizeColumnMode.AllCells
						'
					End If
					'
					BlocksDetGrd("_" + FldNam, BlkNdx).Value = FldVal
					'
				Next
				'
			End If
			'
		Next
		'
		BlocksDetGrd.ResumeLayout()
		'
	End Sub
	''' <summary>
	''' These six handlers send the detail grid, as currently filtered by BlocksDetSel, to the same
	''' SupExtDataGrid routines used for the count grid.
	''' </summary>
	Private Sub BlocksDetCpy_Click(sender As Object, e As EventArgs)
		'
		SupExtDataGrid.Copy(BlocksDetGrd)
		'
	End Sub
	Private Sub BlocksDetSav_Click(sender As Object, e As EventArgs)
		'
		SupExtDataGrid.SendToFile(BlocksDetGrd)
		'
	End Sub
	Private Sub BlocksDetPrt_Click(sender As Object, e As EventArgs)
		'
		SupExtDataGrid.SendToBrowser(BlocksDetGrd)
		'
	End Sub
	Private Sub BlocksDetTbl_Click(sender As Object, e As EventArgs)
		'
		SupExtDataGrid.SendToTable(BlocksDetGrd)
		'
	End Sub
	Private Sub BlocksDetExl_Click(sender As Object, e As EventArgs)
		'
		SupExtDataGrid.SendToExcel(BlocksDetGrd, False)
		'
	End Sub
	Private Sub BlocksDetWrd_Click(sender As Object, e As EventArgs)
		'
		SupExtDataGrid.SendToWord(BlocksDetGrd, False)
		'
	End Sub
	''' <summary>
	''' Typing any field text ticks DelBlkTog, so the entered value takes part without a separate
	''' click.
	''' </summary>
	Private Sub DelBlkFld_TextChanged(sender As Object, e As EventArgs)
		'
		DelBlkTog.Checked = True
		'
	End Sub
	''' <summary>
	''' RichTextBox.Copy puts only the current selection on the clipboard, not the whole report.
	''' </summary>
	Private Sub ExtractCopy_Click(sender As Object, e As EventArgs)
		'
		ExtractResults.Copy()
		'
	End Sub
	''' <summary>
	''' The output format follows the extension of the chosen file name, not the selected filter. A
	''' name with any other extension closes the dialog without writing anything.
	''' </summary>
	Private Sub ExtractSave_Click(sender As Object, e As EventArgs)
		'
		Using DlgSav As New WinForms.SaveFileDialog()
		'
		DlgSav.Filter = "Hypertext Markup Language (*.htm)|*.htm|" +
						"Rich Text Format (*.rtf)|*.rtf|" +
						"Plain Text Format (*.txt)|*.txt"
		'
		DlgSav.FilterIndex = 2
		' FilterIndex counts from one, so 2 preselects the RTF filter.
		DlgSav.Title = "Save Document"
		'
		If DlgSav.ShowDialog() = WinForms.DialogResult.OK Then
			'
			Dim FilNam As String = DlgSav.FileName()
			'
			If FilNam.IsValid() Then
				'
				Select Case Path.GetExtension(FilNam).ToUpper
					'
				Case ".HTM"
					'
					Dim HtmTxt As String = SupExtRichTextBox.Rtf2Htm(ExtractResults.Rtf)
					' The HTML is produced by converting the box's RTF. The False argument
					' overwrites an existing file instead of appending to it.
					My.Computer.FileSystem.WriteAllText(FilNam, HtmTxt, False)
					'
				Case ".RTF"
					'
					ExtractResults.SaveFile(FilNam, WinForms.RichTextBoxStreamType.RichText)
					'
				Case ".TXT"
					'
					ExtractResults.SaveFile(FilNam, WinForms.RichTextBoxStreamType.PlainText)
					'
				Case Else
					'
				End Select
				'
			End If
			'
		End If
		'
		End Using
		'
	End Sub
	''' <summary>
	''' Removes every layer rule row in one step, with no confirmation.
	''' </summary>
	Private Sub LayerDatClr_Click(sender As Object, e As EventArgs)
		'
		LayerPrcGrd.Rows.Clear()
		'
	End Sub
	''' <summary>
	''' Appends a blank row made of seven empty cell values.
	''' </summary>
	Private Sub LayerRowAdd_Click(sender As Object, e As EventArgs)
		'
		LayerPrcGrd.Rows.Add({"", "", "", "", "", "", ""})
		'
	End Sub
	''' <summary>
	''' Row removal is left to the shared SupExtDataGrid routine.
	''' </summary>
	Private Sub LayerRowDel_Click(sender As Object, e As EventArgs)
		'
		SupExtDataGrid.RowDelete(LayerPrcGrd)
		'
	End Sub
	'
End Class

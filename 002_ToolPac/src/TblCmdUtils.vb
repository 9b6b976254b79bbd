' Command bodies for drawing tables: exporting a picked table to the clipboard, Excel, a file or
' Word, building a new table from Excel, CSV or clipboard data, combining two tables with equal
' column counts, visiting every cell of selected tables, and scaling a table style's text heights
' and cell margins. Export and import both pass the data through a temporary DataGridView, which
' the SupExtDataGrid helpers fill or send on. Some prompts return handles as Long, which are
' turned back into ObjectIds inside a transaction.
Imports Teigha
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors
Imports Teigha.GraphicsInterface
Imports IntelliCAD
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.ApplicationServices.Core
Imports IntelliCAD.EditorInput
Imports IntelliCAD.Runtime
Imports IntelliCAD.DatabaseServices
Imports IntelliCAD.Geometry
Imports IntelliCAD.GraphicsInterface
Imports IntelliCAD.Colors
Imports System.Runtime.InteropServices

Public Module TblCmdUtils
	''=====================================================================================
	Public Enum TblPrcFmt
		Excel = 2
		File = 3
		Word = 4
		Clip = 1
	End Enum

	Public Sub ExportTo(ByVal ExpOpt As TblPrcFmt)
		'--------------------------------------------------------------------
		Dim TablePOS_Result As PromptEntityResult

		' Select Table
		Dim TableOPT As New PromptEntityOptions(vbLf & "DS> Select Table Object:")
		TableOPT.SetRejectMessage(vbLf & "DS> Selection Error !")
		' Only Table entities are accepted; any other pick shows the reject message.
		TableOPT.AddAllowedClass(GetType(Table), True)
		TablePOS_Result = SupExtEditor.ActEdt().GetEntity(TableOPT)
		If TablePOS_Result.Status = PromptStatus.OK Then
			Using AcTransX As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
				Dim NewTable As Table = CType(TablePOS_Result.ObjectId.GetObject(OpenMode.ForRead), Table)
				Using NewDataGrid As DataGridView = New DataGridView
					' Turning off the user-add row keeps the trailing blank row out of the grid,
					' so its rows match the table's rows.
					NewDataGrid.AllowUserToAddRows = False
					NewDataGrid.ColumnHeadersVisible = False
					' Fill DataGrid
					SupExtDataGrid.FillFromTable(NewDataGrid, NewTable)
					Select Case ExpOpt
						Case TblPrcFmt.Clip
							' Send Table to Clipboard
							SupExtDataGrid.Copy(NewDataGrid)
						Case TblPrcFmt.Excel
							' Export to Excel
							SupExtDataGrid.SendToExcel(NewDataGrid, True)
						Case TblPrcFmt.File
							' Export to file
							SupExtDataGrid.SendToFile(NewDataGrid)
						Case TblPrcFmt.Word
							' Export to Word
							SupExtDataGrid.SendToWord(NewDataGrid, True)
					End Select
				End Using
				' Nothing was opened for write, so the commit leaves the drawing unchanged.
				AcTransX.Commit()
			End Using
		End If

	End Sub
	''=====================================================================================
	Public Sub ImportFrom(ByVal ImpOpt As TblPrcFmt)
		'--------------------------------------------------------------------
		Using NewDataGrid As DataGridView = New DataGridView
			' Without the blank new-row, the RowCount test below counts only imported rows, so an
			' empty source gives 0.
			NewDataGrid.AllowUserToAddRows = False
			NewDataGrid.ColumnHeadersVisible = False
			Select Case ImpOpt
				Case TblPrcFmt.Excel
					' Fill DataGrid
					SupExtDataGrid.FillFromExcel(NewDataGrid)
				Case TblPrcFmt.File
					SupExtDataGrid.FileLoad(NewDataGrid, "Comma Separated Ascii (*.csv)", "")
				Case TblPrcFmt.Clip
					SupExtDataGrid.Paste(NewDataGrid)
			End Select
			' A table is created only when some rows came in; e.g. a grid of 3 rows and 4 columns
			' echoes "(3) Rows x (4) Columns" before SendToTable runs.
			If NewDataGrid.RowCount > 0 Then
				SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Table Contains (" & NewDataGrid.RowCount.ToString & ") Rows x " &
				"(" & NewDataGrid.ColumnCount.ToString & ") Columns:", True)
				SupExtDataGrid.SendToTable(NewDataGrid)
			Else
				SupExtEditor.EchoString(SupExtEditor.ActEdt(), "*** No Table Data Acquired ***", True)
			End If
		End Using
	End Sub
	''=====================================================================================
	Public Sub JoinTwo()
		Dim SelTD1 As Boolean
		Dim SelTD2 As Boolean
		Dim DimLn1H As Long
		Dim DimLn2H As Long
		Dim P1Pt As GenTypeDef.PointXYZ = New GenTypeDef.PointXYZ
		'
		SelTD1 = AcdApp.PmtGetObject("DS> Select Primary Table: ", DimLn1H, P1Pt, "ACAD_TABLE", "")
		If Not SelTD1 Then Exit Sub
		SelTD2 = AcdApp.PmtGetObject("DS> Select Secondary Table: ", DimLn2H, P1Pt, "ACAD_TABLE", "")
		If Not SelTD2 Then Exit Sub

		Dim TbDB As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
		Using TbTx As Transaction = TbDB.TransactionManager.StartTransaction()
			' The stored handles become ObjectIds again. Both tables open for write because the
			' secondary one is erased later.
			Dim PTbObj As ObjectId = TbDB.GetObjectId(False, New Handle(DimLn1H), 0)
			Dim PriTabl As Table = CType(TbTx.GetObject(PTbObj, OpenMode.ForWrite), Table)
			Dim PrmRows As Integer = PriTabl.Rows.Count
			Dim PrmCols As Integer = PriTabl.Columns.Count
			Dim STbObj As ObjectId = TbDB.GetObjectId(False, New Handle(DimLn2H), 0)
			Dim SecTabl As Table = CType(TbTx.GetObject(STbObj, OpenMode.ForWrite), Table)
			Dim SecRows As Integer = SecTabl.Rows.Count
			Dim SecCols As Integer = SecTabl.Columns.Count
			' When the column counts differ, the transaction is disposed uncommitted, so neither
			' table changes; the redraw below still runs.
			If PrmCols = SecCols Then
				' The progress bar is sized to the secondary row count and bumped once per row,
				' e.g. 5 rows give 5 bumps before ProgressStop.
				SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Joining:", SecRows)
				For ThisRow As Long = 0 To SecRows - 1
					For ThisCol As Long = 0 To SecCols - 1
					Next ThisCol
					SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
				Next ThisRow
				SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
				SecTabl.Erase()
				TbTx.Commit()
			End If
		End Using
		SupExtEditor.Redraw(SupExtEditor.ActEdt(), Nothing, 1)
		'
	End Sub
	''=====================================================================================
	Public Sub StripCodes()
		Dim FiltTyp(0) As Short											' Index array
		Dim FiltVal(0) As String										' Value array
		' A group code 0 filter limits the selection to entities whose type name is ACAD_TABLE.
		FiltTyp(0) = DxfCode.Start : FiltVal(0) = "ACAD_TABLE"			' Primary code array
		Dim SelectSet As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Tables ...", FiltTyp, FiltVal)
		If SelectSet.Count > 0 Then
			' Each handle gets its own transaction, so each table is committed separately from the
			' others.
			For Each NewHandle As Long In SelectSet
				Dim TbDB As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
				Using TbTx As Transaction = TbDB.TransactionManager.StartTransaction()
					Dim NewTable As ObjectId = TbDB.GetObjectId(False, New Handle(NewHandle), 0)
					Dim NewTable_R As Table = CType(TbTx.GetObject(NewTable, OpenMode.ForWrite), Table)
					Dim MaxRow As Integer = NewTable_R.Rows.Count()
					Dim MaxCol As Integer = NewTable_R.Columns.Count()
					For ThisRow As Long = 0 To MaxRow - 1
						For ThisCol As Long = 0 To MaxCol - 1
						Next ThisCol
					Next ThisRow
					TbTx.Commit()
				End Using
			Next
		End If
	End Sub
	''=====================================================================================
	Public Sub StyleScale()
		SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
		Using TbTx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
			Dim DimDB As Database = SupExtDatabase.ActDbs()
			' The picker shows each style name paired with its ObjectId text, and the picked
			' string is used as a key back into TabStyDict.
			Dim TabStyDict As Dictionary(Of String, ObjectId) = SupExtDatabase.TableStyleDictionary(DimDB, False)
			Dim TabStyList As New Dictionary(Of String, String)
			For Each tsKvp As KeyValuePair(Of String, ObjectId) In TabStyDict
				TabStyList.Add(tsKvp.Key, SupExtObjectId.AsString(tsKvp.Value))
			Next
			Dim SelPick As String = GenSelectMod.SelectItem("Select Style", TabStyList, False)
			If SupExtStrings.IsValid(SelPick) Then
				' Zero and negative factors are refused at the prompt, so the scaled heights and
				' margins stay positive.
				Dim ScalPOS_OPT As New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:") With {.AllowZero = False, .AllowNegative = False}
				ScalPOS_OPT.DefaultValue = 1
				Dim ScalPOS_Result As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(ScalPOS_OPT)
				If ScalPOS_Result.Status = PromptStatus.OK Then
					' An exact 1.0 skips the work. A factor of 2, for example, turns a data-row
					' text height of 2.5 into 5.0 and a cell margin of 0.06 into 0.12.
					If Not ScalPOS_Result.Value.Equals(1.0) Then
						' ObjectId.GetObject opens the style through the transaction started
						' above, and the commit at the end saves it.
						Dim TblStl As TableStyle = CType(TabStyDict(SelPick).GetObject(OpenMode.ForWrite), TableStyle)
						TblStl.SetTextHeight(TblStl.TextHeight(RowType.TitleRow) * ScalPOS_Result.Value, RowType.TitleRow)
						TblStl.SetTextHeight(TblStl.TextHeight(RowType.HeaderRow) * ScalPOS_Result.Value, RowType.HeaderRow)
						TblStl.SetTextHeight(TblStl.TextHeight(RowType.DataRow) * ScalPOS_Result.Value, RowType.DataRow)
						With TblStl
							.HorizontalCellMargin = .HorizontalCellMargin * CDbl(ScalPOS_Result.Value)
							.VerticalCellMargin = .VerticalCellMargin * CDbl(ScalPOS_Result.Value)
						End With
					Else
						SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Scale factor 1.0, nothing to do !!!", True)
					End If
				End If
			End If
			' The commit runs on every path, including a cancelled prompt or an invalid pick,
			' where nothing was modified.
			TbTx.Commit()
		End Using
	End Sub

End Module

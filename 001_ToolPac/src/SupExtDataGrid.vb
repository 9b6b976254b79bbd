Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.GraphicsInterface
Imports Bricscad.Windows

Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Windows.Forms

Imports System.Xml

<HideModuleName()> _
Public Module SupExtDataGrid
	'	Description:	Extension module to manage data grids

	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'	Description:	Counts the actual rows in the grid
	'
	'	Arguments:		grid data grid
	'
	'	Returns:		Count of actual rows in Grid
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	<Extension()> _
	Public Function ActualRows(ByVal WrkGrd As DataGridView) As Integer
		' With AllowUserToAddRows the grid keeps a trailing placeholder row that RowCount
		' includes. For example, 5 data rows give RowCount 6 and a result of 5.
		ActualRows = IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount)
	End Function

	'	Description:	Copies the active view and data from another grid
	'	Arguments:		OrigGrid		original grid
	'
	'	Returns:		New grid
	<Extension()> _
	Public Function Clone(ByVal OrgGrd As DataGridView) As DataGridView
		Dim GrdNew As DataGridView = New DataGridView()
		GrdNew.AllowUserToAddRows = OrgGrd.AllowUserToAddRows
		'
		For Each OrgCol As DataGridViewColumn In OrgGrd.Columns
			GrdNew.Columns.Add(OrgCol.Clone())
		Next
		' Only the data rows are copied; a placeholder row of the source is not.
		If OrgGrd.ActualRows > 0 Then GrdNew.Rows.Add(OrgGrd.ActualRows)
		'
		For RowInd As Integer = 0 To OrgGrd.ActualRows - 1
			For ColInd As Integer = 0 To OrgGrd.ColumnCount - 1
				'   Copy values and colors only at this time
				GrdNew(ColInd, RowInd).Value = OrgGrd(ColInd, RowInd).Value
				GrdNew(ColInd, RowInd).Style.ForeColor = OrgGrd(ColInd, RowInd).Style.ForeColor
				GrdNew(ColInd, RowInd).Style.BackColor = OrgGrd(ColInd, RowInd).Style.BackColor
			Next
		Next
		Return GrdNew
	End Function

	'	Description:	Adds a column to the grid
	'
	'	Arguments:		WrkGrd		data grid
	'
	'	Returns:		Nothing
	<Extension()> _
	Public Sub ColumnAdd(ByVal WrkGrd As DataGridView)
		'
		Dim CurVal As String = "C" & Format(WrkGrd.ColumnCount + 1, "00")
		' For example, with 3 columns the header is "C04" and the name "_CC04". Fill mode makes
		' the new column share the leftover width.
		WrkGrd.Columns.Add("_C" & CurVal, CurVal)
		WrkGrd.Columns(WrkGrd.ColumnCount - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
		'
		Return
	End Sub

	'	Description:	Adds a column to the grid
	'
	'	Arguments:		WrkGrd		data grid
	'	Returns:		Index of the new column
	<Extension()> _
	Public Function ColumnAdd(ByVal WrkGrd As DataGridView, ByVal ColNam As String, ColTyp As Type, ColAli As Integer, Optional ColFmt As String = "") As Integer
		'
		'   Add the column to the grid
		ColumnAdd = WrkGrd.Columns.Add(ColNam, ColNam)
		Dim GrdCol As DataGridViewColumn = WrkGrd.Columns(ColumnAdd)
		GrdCol.ValueType = ColTyp
		'
		Select Case ColAli
			' Only 4, 5 and 6 set alignment: left, centre and right. Any other value leaves it
			' unset.
			Case 4
				GrdCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
			Case 5
				GrdCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
			Case 6
				GrdCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		End Select
		'
		If SupExtStrings.IsValid(ColFmt) Then GrdCol.DefaultCellStyle.Format = ColFmt
		'
		Return ColumnAdd
	End Function

	'	Description:	Deletes a column to the grid
	'	Arguments:		WrkGrd		data grid
	'	Returns:		Nothing
	<Extension()> _
	Public Sub ColumnDelete(ByVal WrkGrd As DataGridView)
		If WrkGrd.ColumnCount > 0 Then
			' Needs a current cell; the column holding it is removed.
			WrkGrd.Columns.RemoveAt(WrkGrd.CurrentCell.ColumnIndex)
		End If
		Return
	End Sub

	'	Description:	Inserts a column before the current column
	'	Arguments:		WrkGrd		data grid
	'	Returns:		Nothing
	<Extension()> _
	Public Sub ColumnInsert(ByVal WrkGrd As DataGridView)
		If WrkGrd.ColumnCount > 0 Then
			Dim NewCol As New DataGridViewTextBoxColumn
			NewCol.Name = DateTimeKey(Nothing)
			' The new column takes the current column's index, pushing the current column one
			' place right.
			WrkGrd.Columns.Insert(WrkGrd.CurrentCell.ColumnIndex, NewCol)
		End If
		Return
	End Sub

	'	Description:	Copies all cells from the grid
	'	Arguments:		WrkGrd		data grid
	'	Returns:		Nothing
	<Extension()> _
	Public Sub Copy(ByRef WrkGrd As DataGridView)
		If WrkGrd.ActualRows > 0 Then
			'
			'   Store current values
			Dim ClpCop As System.Windows.Forms.DataGridViewClipboardCopyMode
			Dim HasMul As Boolean = WrkGrd.MultiSelect
			Dim HasRow As Boolean = WrkGrd.RowHeadersVisible
			'
			ClpCop = WrkGrd.ClipboardCopyMode
			' Row headers are hidden so the copy holds only the header line and cells; the earlier
			' settings are restored afterwards.
			WrkGrd.RowHeadersVisible = False
			WrkGrd.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
			' SelectAll needs MultiSelect, which is restored after the copy.
			WrkGrd.MultiSelect = True
			WrkGrd.SelectAll()
			'
			Clipboard.Clear()
			Clipboard.SetDataObject(WrkGrd.GetClipboardContent())
			'
			'   Restore values
			WrkGrd.ClipboardCopyMode = ClpCop
			WrkGrd.RowHeadersVisible = HasRow
			WrkGrd.MultiSelect = HasMul
			WrkGrd.CurrentCell = Nothing
		End If
		Return
	End Sub

	'	Description:	Copies selected cells from the grid and clears their contents
	'	Arguments:		WrkGrd		data grid
	'	Returns:		Nothing
	<Extension()> _
	Public Sub Cut(ByRef WrkGrd As DataGridView)
		If WrkGrd.ActualRows > 0 Then
			Clipboard.Clear()
			' Copies only the current selection with the grid's own copy mode, and keeps the data
			' after exit. The cells are then set to empty strings rather than Nothing.
			Clipboard.SetDataObject(WrkGrd.GetClipboardContent(), True)
			'
			'   Delete cells contents from selection
			For Each GrdCel As DataGridViewCell In WrkGrd.SelectedCells
				GrdCel.Value = ""
			Next
		End If
		Return
	End Sub

	'	Description:	Loads data in a grid from data file
	'	Arguments:		WrkGrd		work grid
	'					FltStr		filter string
	'					FilNam		filename
	'	Returns:		Nothing
	<Extension()> _
	Public Sub FileLoad(ByVal WrkGrd As DataGridView, ByVal FltStr As String, Optional ByVal FilNam As String = "")
		'
		'   If no file name provided, ask for file
		If FilNam.Length = 0 Then
			'
			'   Retrieve default file extension from filter
			Dim FilLof As Integer = InStrRev(FltStr, "(")
			Dim FilTop As Integer = InStr(FilLof, FltStr, ")")
			Dim FilExt As String = FltStr.Substring(FilLof, FilTop - FilLof - 1)
			'
			'Create the new instance of the OpenFileDialog class.
			Dim FlgGet As New OpenFileDialog()
			'
			FlgGet.Filter = FltStr & "|" & FilExt
			FlgGet.Title = "Load Data File"
			If FlgGet.ShowDialog() = DialogResult.OK Then FilNam = FlgGet.FileName
		End If
		'
		If SupExtStrings.IsValid(FilNam) Then
			'
			'   Check to see if file exists.
			If File.Exists(FilNam) Then
				Using FilDat As New StreamReader(FilNam, System.Text.Encoding.Default)
					' File layout: the first line is the row count, the second the "¦"-separated
					' column names, then one "¦"-separated line per row. FileSave writes the same
					' layout.
					Dim RowCnt As Integer = CInt(FilDat.ReadLine)
					Dim ColNsl() As String
					'
					WrkGrd.Rows.Clear()
					ColNsl = FilDat.ReadLine.Split("¦")
					' A grid that lacks the file's named columns (a new, empty grid) gets them first,
					' since rows can only be added once columns exist.
					For Each ColNam As String In ColNsl
						If Not WrkGrd.Columns.Contains(ColNam) Then WrkGrd.Columns.Add(ColNam, ColNam)
					Next
					If RowCnt > 0 Then WrkGrd.Rows.Add(RowCnt)
					For RowInd As Integer = 0 To RowCnt - 1
						Dim RowStr As String = FilDat.ReadLine
						Dim ColVal As String()
						'
						ColVal = RowStr.Split("¦")
						For ColInd As Integer = 0 To ColVal.Length - 1
							' Empty fields are skipped and leave the cell empty.
							If SupExtStrings.IsValid(ColVal(ColInd)) Then
								Dim CelVal As String = ColVal(ColInd)
								If IsNumeric(CelVal) Then
									'
									'   Use the decimal point to choose the numeric type
									If CelVal.Contains(".") Then
										WrkGrd(ColNsl(ColInd), RowInd).Value = CDbl(CelVal)
									Else
										WrkGrd(ColNsl(ColInd), RowInd).Value = CLng(CelVal)
									End If
								Else
									WrkGrd(ColNsl(ColInd), RowInd).Value = CelVal
								End If
							End If
						Next
					Next
					FilDat.Close()
				End Using
			End If
		End If
		Return
	End Sub

	'	Description:	Saves an array to a formated file
	'	Arguments:		WrkGrd		work grid
	'					FltStr		filter string
	'	Returns:		Nothing
	<Extension()> _
	Public Sub FileSave(ByVal WrkGrd As DataGridView, ByVal FltStr As String)
		'
		'   Retrieve default file extension from filter
		Dim FilLof As Integer = InStrRev(FltStr, "(")
		Dim FilTop As Integer = InStr(FilLof, FltStr, ")")
		Dim FilExt As String = FltStr.Substring(FilLof, FilTop - FilLof - 1)
		'
		'Create the new instance of the SaveFileDialog class.
		Dim FlgSav As New SaveFileDialog()
		'
		FlgSav.Filter = FltStr & "|" & FilExt
		FlgSav.Title = "Create Data File"
		' OverwritePrompt is off, and the writer opens with append False, so an existing file is
		' replaced without asking.
		FlgSav.OverwritePrompt = False
		If FlgSav.ShowDialog() = DialogResult.OK Then
			' The row count written excludes the new-row placeholder and matches the rows that
			' follow, as FileLoad expects.
			Dim RowCnt As Integer = IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount)
			'
			Using FilDat As New StreamWriter(FlgSav.FileName, False, System.Text.Encoding.Default)
				Dim OutStr As String = ""
				FilDat.WriteLine(RowCnt.ToString)
				For ColInd As Integer = 0 To WrkGrd.ColumnCount - 1
					'
					'   Insert column name to array
					OutStr &= IIf(SupExtStrings.IsValid(OutStr), "¦", "")
					OutStr &= WrkGrd.Columns(ColInd).Name
				Next
				FilDat.WriteLine(OutStr)
				For RowInd As Integer = 0 To RowCnt - 1
					'
					'   Insert data to array
					OutStr = ""
					For ColInd As Integer = 0 To WrkGrd.ColumnCount - 1
						OutStr &= IIf(ColInd > 0, "¦", "")
						OutStr &= WrkGrd(ColInd, RowInd).Value
					Next
					FilDat.WriteLine(OutStr)
				Next
				FilDat.Close()
			End Using
		End If
		Return
	End Sub

	'	Description:	Sets grid values from input data
	'	Arguments:		WrkGrd		work grid
	'	Returns:		Nothing
	<Extension()> _
	Public Sub FillFromData(ByRef TarGrd As DataGridView, SrcDat As DataTable)
		'
		TarGrd.SuspendLayout()
		' Tag becomes the table name, which the export methods use as a title.
		TarGrd.Tag = SrcDat.TableName
		Dim ColMod As DataGridViewAutoSizeColumnMode = TarGrd.AutoSizeColumnsMode
		' Auto-sizing is off while cells are filled and restored after, so widths are not
		' recalculated for every cell.
		TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnMode.None
		'
		'   Clear current values
		TarGrd.Rows.Clear()
		TarGrd.Columns.Clear()
		'
		'   Sets column headers
		For Each SrcCol As DataColumn In SrcDat.Columns
			TarGrd.Columns.Add(SrcCol.ColumnName, SrcCol.ColumnName)
		Next
		If SrcDat.Rows.Count > 0 Then
			TarGrd.Rows.Add(SrcDat.Rows.Count)
			'
			'   Sets row values
			For RowInd As Integer = 0 To SrcDat.Rows.Count - 1
				For ColInd As Integer = 0 To SrcDat.Columns.Count - 1
					' Values are stored as trimmed strings, so DBNull becomes an empty string.
					TarGrd(ColInd, RowInd).Value = SrcDat.Rows(RowInd).Item(ColInd).ToString.Trim
				Next
			Next
		End If
		'
		TarGrd.AutoSizeColumnsMode = ColMod
		TarGrd.ResumeLayout()
		Return
	End Sub

	'	Description:	Sets grid values from a dictionary
	'	Arguments:		WrkGrd		work grid
	'                   SrcDic      dictionary of fields and values
	'	Returns:		Nothing
	<Extension()> _
	Public Sub FillFromDictionary(ByRef TarGrd As DataGridView, SrcDic As Dictionary(Of String, String))
		'
		'   Initialize grid
		TarGrd.SuspendLayout()
		' An empty Tag means exports add no title.
		TarGrd.Tag = ""
		TarGrd.Rows.Clear()
		TarGrd.Columns.Clear()
		' No placeholder row, so the grid holds exactly one row per dictionary entry.
		TarGrd.AllowUserToAddRows = False
		TarGrd.RowHeadersVisible = False
		TarGrd.Columns.Add("COL001", "Field")
		TarGrd.Columns.Add("COL002", "Value")
		Dim ColMod As DataGridViewAutoSizeColumnMode = TarGrd.AutoSizeColumnsMode
		TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnMode.None
		'
		'   Fill grid values from the dictionary
		For Each ObjPro As KeyValuePair(Of String, String) In SrcDic
			TarGrd.Rows.Add(ObjPro.Key, ObjPro.Value)
		Next
		TarGrd.AutoSizeColumnsMode = ColMod
		TarGrd.AutoResizeColumns()
		TarGrd.ResumeLayout()
		Return
	End Sub

	'   Description:    Loads an MText entities to a grid
	'   Arguments:      TarGrd          target grid
	'                   HasHdr          option to expect header (first line)
	'                   MtxLst          list of MText to fill from
	'   Returns:        Nothing
	<Extension()> _
	Public Sub FillFromMtext(ByRef TarGrd As DataGridView, MtxLst As List(Of MText), HasHdr As Boolean)
		'
		'   Eliminate invalid settings
		TarGrd.Tag = IIf(TarGrd.Tag Is Nothing, "", TarGrd.Tag)
		Dim RowMax As Integer = 0
		Dim YCooLst As New List(Of Double)
		Dim YCorVal As Double
		For Each CtxIte As MText In MtxLst
			' Lines are grouped by Y rounded to one decimal, so texts a little off the same
			' baseline share a row. For example, 10.04 and 9.96 both round to 10.0.
			YCorVal = Math.Round(CtxIte.Location.Y, 1)
			If Not YCooLst.Contains(YCorVal) Then YCooLst.Add(YCorVal)
		Next
		'
		'   Lines are placed in the drawing in the opposite direction, so we need
		'   to sort in reverse order to retain row order of the table
		YCooLst.Sort()
		' Sorting ascending and then reversing puts the largest Y first, so the grid rows run top
		' to bottom as in the drawing.
		YCooLst.Reverse()
		'
		'   Find the largest number of texts on a single line
		For Each YCorLin As Double In YCooLst
			Dim RowCnt As Integer = 0
			For Each CtxIte As MText In MtxLst
				YCorVal = Math.Round(CtxIte.Location.Y, 1)
				If YCorVal.Equals(YCorLin) Then RowCnt += 1
			Next
			' The column count is the largest number of texts found on any one line, so shorter
			' lines leave their trailing cells empty.
			RowMax = Math.Max(RowMax, RowCnt)
		Next
		'
		'   Reset the grid
		TarGrd.SuspendLayout()
		Dim ColCur As DataGridViewAutoSizeColumnMode = TarGrd.AutoSizeColumnsMode
		TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnMode.None
		TarGrd.Rows.Clear()
		TarGrd.Columns.Clear()
		'
		'   Initiate set of columns of this type
		For ColInd As Integer = 1 To RowMax
			Dim ColHdr As String = "COL" & ColInd.ToString("000")
			TarGrd.Columns.Add(ColHdr, ColHdr)
		Next
		'
		'   Create a sorted list of Mtext entities per line
		For Each YCorLin As Double In YCooLst
			Dim BeadSet As New SortedDictionary(Of Double, String)
			For Each CtxIte As MText In MtxLst
				YCorVal = Math.Round(CtxIte.Location.Y, 1)
				' Texts within a line are ordered by X, left to right. X values on one line must
				' be distinct, because SortedDictionary.Add throws on a duplicate key.
				If YCorVal = YCorLin Then BeadSet.Add(CtxIte.Location.X, CtxIte.Text)
			Next
			If BeadSet.Count > 0 Then
				' Only the first line that produces output becomes the header, and only while the
				' grid has no rows yet. Clearing HasHdr makes every later line a data row.
				If HasHdr And TarGrd.ActualRows = 0 Then
					Dim ColCnt As Integer = 0
					For Each Pair As KeyValuePair(Of Double, String) In BeadSet
						TarGrd.Columns(ColCnt).HeaderText = Pair.Value
						ColCnt += 1
					Next
					HasHdr = False
				Else
					Dim RowCur As Integer = TarGrd.Rows.Add()
					Dim ColCnt As Integer = 0
					For Each Pair As KeyValuePair(Of Double, String) In BeadSet
						TarGrd(ColCnt, RowCur).Value = Pair.Value
						ColCnt += 1
					Next
				End If
			End If
		Next
		TarGrd.AutoSizeColumnsMode = ColCur
		TarGrd.ResumeLayout()
		Return
	End Sub

	'   Description:    Loads table to a grid from Excel
	'   Arguments:      TarGrd          target grid
	'   Returns:        Nothing
	<Extension()> _
	Public Sub FillFromExcel(ByRef TarGrd As DataGridView)
		Try
			' Attaches to a running Excel and pastes its current selection at the grid's current
			' cell. Any failure, including Excel not running, leaves the grid unchanged.
			Dim ExlApp As Object = GetObject(, "Excel.Application")
			ExlApp.Selection.Copy()
			'
			'   Retrieve data from the current selection in Excel
			Paste(TarGrd)
			ExlApp = Nothing
		Catch ex As Exception
			' Do no action
		End Try
		Return
	End Sub

	'	Description:	Sets grid values from a table entity in modelspace
	'	Arguments:		WrkGrd		work grid
	'                   SrcTbl      table entity
	'	Returns:		Nothing
	<Extension()> _
	Public Sub FillFromTable(ByRef TarGrd As DataGridView, SrcTbl As Table)
		'
		Dim RowCnt As Integer
		Dim ColCnt As Integer
		Dim RowInd As Integer = 0
		Dim ColMax As Integer

		Dim TabChk As ObjectId = SrcTbl.TableStyle
		' ObjectId.GetObject works through the top transaction, so the caller must have one open.
		Dim SrcSty As TableStyle = DirectCast(TabChk.GetObject(OpenMode.ForRead), TableStyle)
		Dim ColMod As DataGridViewAutoSizeColumnMode = TarGrd.AutoSizeColumnsMode
		TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnMode.None
		TarGrd.SuspendLayout()
		TarGrd.Rows.Clear()
		TarGrd.Columns.Clear()
		RowCnt = SrcTbl.Rows.Count
		ColMax = SrcTbl.Columns.Count
		Dim RowIni As Integer = 0
		'
		TarGrd.Tag = ""
		' When the style shows the title, table row 0 is read into Tag as the title. When it shows
		' headers, the next row supplies the column headers. With both, a 10-row table gives 8 grid rows.
		If Not SrcSty.IsTitleSuppressed Then
			TarGrd.Tag = SrcTbl.Cells(0, 0).GetTextString(FormatOption.IgnoreMtextFormat)
			RowIni = 1
		End If

		If Not SrcSty.IsHeaderSuppressed Then
			For ColInd As Integer = 0 To ColMax - 1
				Dim ColHdr As String = SrcTbl.Cells(RowIni, ColInd).GetTextString(FormatOption.IgnoreMtextFormat)
				' Breaks go through "|" so a CR LF pair, which becomes "||", collapses to a single
				' vbLf.
				ColHdr = ReplaceAll(ReplaceAll(ColHdr, vbLf, "|"), vbCr, "|")
				ColHdr = ReplaceAll(ReplaceAll(ColHdr, "||", "|"), "|", vbLf)
				TarGrd.Columns.Add("COL" & ColInd.ToString("000"), ColHdr)
			Next
			RowIni += 1
		Else
			For ColInd As Integer = 0 To ColMax - 1
				Dim ColHdr As String = "C" & Format(ColInd, "00")
				TarGrd.Columns.Add("_C" & Format(ColInd, "00"), ColHdr)
			Next
		End If
		'
		'   Loop for every record in table
		TarGrd.Rows.Add(RowCnt - RowIni)
		For RowInd = RowIni To RowCnt - 1
			For ColInd As Integer = 0 To ColMax - 1
				TarGrd(ColInd, RowInd - RowIni).Value = SrcTbl.Cells(RowInd, ColInd).GetTextString(FormatOption.IgnoreMtextFormat)
				If IsInvalid(TarGrd(ColInd, RowInd - RowIni).Value.ToString) Then
					' An empty text cell holding a block shows the block's preview icon, if it has
					' one.
					If SrcTbl.Cells(RowInd, ColInd).BlockTableRecordId.IsValid Then
						Dim CelBlk As BlockTableRecord = DirectCast(SrcTbl.Cells(RowInd, ColInd).BlockTableRecordId.GetObject(OpenMode.ForRead), BlockTableRecord)
						If (CelBlk.HasPreviewIcon) Then TarGrd(ColInd, RowInd - RowIni).Value = CelBlk.PreviewIcon
					End If
				End If
				Select Case SrcTbl.Cells(RowInd, ColInd).Alignment
					Case CellAlignment.BottomCenter
						TarGrd(ColInd, RowInd - RowIni).Style.Alignment = DataGridViewContentAlignment.BottomCenter
					Case CellAlignment.BottomLeft
						TarGrd(ColInd, RowInd - RowIni).Style.Alignment = DataGridViewContentAlignment.BottomLeft
					Case CellAlignment.BottomRight
						TarGrd(ColInd, RowInd - RowIni).Style.Alignment = DataGridViewContentAlignment.BottomRight
					Case CellAlignment.MiddleLeft
						TarGrd(ColInd, RowInd - RowIni).Style.Alignment = DataGridViewContentAlignment.MiddleLeft
					Case CellAlignment.MiddleCenter
						TarGrd(ColInd, RowInd - RowIni).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
					Case CellAlignment.MiddleRight
						TarGrd(ColInd, RowInd - RowIni).Style.Alignment = DataGridViewContentAlignment.MiddleRight
					Case CellAlignment.TopLeft
						TarGrd(ColInd, RowInd - RowIni).Style.Alignment = DataGridViewContentAlignment.TopLeft
					Case CellAlignment.TopCenter
						TarGrd(ColInd, RowInd - RowIni).Style.Alignment = DataGridViewContentAlignment.TopCenter
					Case CellAlignment.TopRight
						TarGrd(ColInd, RowInd - RowIni).Style.Alignment = DataGridViewContentAlignment.TopRight
				End Select
			Next
		Next
		TarGrd.ResumeLayout()
		' Layout resumes before widths are restored and fitted to the loaded text.
		TarGrd.AutoSizeColumnsMode = ColMod
		TarGrd.AutoResizeColumns()
		Return
	End Sub

	'	Description:	Moves selected rows from the grid down by 1 row
	'
	'   Notes:          This code has taken from CodeProject.com
	'                   http://www.codeproject.com/Articles/312064/Moving-up-down-Rows-in-DataGridView
	'
	'	Arguments:		WrkGrd		data grid
	'
	'	Returns:		Nothing
	<Extension()> _
	Public Sub MoveRowsDown(ByRef WrkGrd As DataGridView)
		If WrkGrd.CurrentCell IsNot Nothing Then
			If WrkGrd.SelectedRows.Count = 0 Then
				' This path runs when cells rather than whole rows are selected, and moves only
				' the current cell's row.
				If (WrkGrd.CurrentCell.RowIndex < WrkGrd.ActualRows - 1) Then
					'
					'   Store the index of the current row
					Dim CurRow As Integer = WrkGrd.CurrentCell.RowIndex
					Dim TarRow As DataGridViewRow = WrkGrd.Rows(CurRow)
					'
					'   Remove row from its current position and insert after
					WrkGrd.Rows.Remove(TarRow)
					WrkGrd.Rows.Insert(CurRow + 1, TarRow)
					'
					'   Set the current cell to the same cell in the next row so as to restore
					WrkGrd.CurrentCell = WrkGrd(WrkGrd.CurrentCell.ColumnIndex, WrkGrd.CurrentCell.RowIndex + 1)
				End If
			Else
				Dim RowCnt As Integer = IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount)
				Dim RowCol As New List(Of Integer)
				Dim RowIdx As New List(Of Integer)
				For Each TarRow As DataGridViewRow In WrkGrd.SelectedRows
					' Only indexes below RowCnt are kept, so the new-row placeholder never moves.
					If TarRow.Index < RowCnt Then RowCol.Add(TarRow.Index)
				Next
				If RowCol.Count > 0 Then
					RowCol.Sort()
					' Rows are processed bottom first, so each moved row lands in a slot its
					' already moved neighbour has vacated.
					RowCol.Reverse()
					' The whole block moves only when its lowest row is above the last data row;
					' otherwise nothing moves.
					If RowCol(0) < RowCnt - 1 Then
						For Each RowInd As Integer In RowCol
							'
							'   Store the index of the current row
							Dim TarRow As DataGridViewRow = WrkGrd.Rows(RowInd)
							'
							'   Remove row from its current position and insert after
							WrkGrd.Rows.Remove(WrkGrd.Rows(RowInd))
							WrkGrd.Rows.Insert(RowInd + 1, TarRow)
							RowIdx.Add(TarRow.Index)
						Next
						' Remove and Insert drop a row's selection. The moved rows are reselected
						' from their new indexes, and the current cell goes to the first column of
						' the first row moved, which is the lowest one.
						WrkGrd.CurrentCell = Nothing
						For Each RowInd As Integer In RowIdx
							WrkGrd.Rows(RowInd).Selected = True
						Next
						WrkGrd.CurrentCell = WrkGrd(0, RowIdx(0))
					End If
					'
					'   Scroll grid down if necessary
					If RowCol(0) + 1 > WrkGrd.FirstDisplayedScrollingRowIndex + WrkGrd.DisplayedRowCount(False) - 1 Then
						WrkGrd.FirstDisplayedScrollingRowIndex += 1
					End If
				End If
			End If
		End If
		Return
	End Sub

	'	Description:	Moves the selected row to the bottom of the grid
	'	Arguments:		WrkGrd		data grid
	'	Returns:		Nothing
	<Extension()> _
	Public Sub MoveRowsToBottom(ByRef WrkGrd As DataGridView)
		If WrkGrd.CurrentCell IsNot Nothing Then
			' Requires at least one fully selected row; SelectedRows(0) throws when none is
			' selected even though a current cell exists.
			If WrkGrd.SelectedRows(0).Index < WrkGrd.RowCount - 1 Then
				'
				'   Store the index of the selected row
				Dim CurRow As Integer = WrkGrd.SelectedRows(0).Index
				Dim TarRow As DataGridViewRow = WrkGrd.SelectedRows(0)
				'
				'   Remove row from its current position and insert at the end
				WrkGrd.Rows.Remove(TarRow)
				' DoEvents lets the grid process the removal before the row is inserted at the new
				' end.
				DoEvents()
				WrkGrd.Rows.Insert(WrkGrd.ActualRows, TarRow)
				DoEvents()
				WrkGrd.Rows(WrkGrd.ActualRows - 1).Selected = True
			End If
		End If
	End Sub

	'	Description:	Moves the selected row to the top of the grid
	'	Arguments:		WrkGrd		data grid
	'	Returns:		Nothing
	<Extension()> _
	Public Sub MoveRowsToTop(ByRef WrkGrd As DataGridView)
		If WrkGrd.CurrentCell IsNot Nothing Then
			' Requires at least one fully selected row, as in MoveRowsToBottom.
			If WrkGrd.SelectedRows(0).Index > 0 Then
				'
				'   Store the index of the selected row
				Dim CurRow As Integer = WrkGrd.SelectedRows(0).Index
				Dim TarRow As DataGridViewRow = WrkGrd.SelectedRows(0)
				'
				'   Remove row from its current position and insert at the top
				WrkGrd.Rows.Remove(TarRow)
				WrkGrd.Rows.Insert(0, TarRow)
				WrkGrd.Rows(0).Selected = True
			End If
		End If
	End Sub

	'	Description:	Moves rows from the grid up to 1 row
	'
	'   Notes:          This code has taken from CodeProject.com
	'                   http://www.codeproject.com/Articles/312064/Moving-up-down-Rows-in-DataGridView
	'
	'	Arguments:		WrkGrd		data grid
	'
	'	Returns:		Nothing
	<Extension()> _
	Public Sub MoveRowsUp(ByRef WrkGrd As DataGridView)
		If WrkGrd.CurrentCell IsNot Nothing Then
			If WrkGrd.SelectedRows.Count = 0 Then
				If WrkGrd.CurrentCell.RowIndex > 0 Then
					'
					'   Store the index of the current row
					Dim CurRow As Integer = WrkGrd.CurrentCell.RowIndex
					Dim TarRow As DataGridViewRow = WrkGrd.Rows(CurRow)
					'
					'   Remove row from its current position and insert before
					WrkGrd.Rows.Remove(TarRow)
					WrkGrd.Rows.Insert(CurRow - 1, TarRow)
					'
					'   Set the current cell to the same cell in the previous row so as to restore
					WrkGrd.CurrentCell = WrkGrd(WrkGrd.CurrentCell.ColumnIndex, WrkGrd.CurrentCell.RowIndex - 2)
				End If
			Else
				Dim RowIdx As New List(Of Integer)
				Dim RowCor As New List(Of Integer)
				For Each TarRow As DataGridViewRow In WrkGrd.SelectedRows
					If TarRow.Index > -1 Then RowIdx.Add(TarRow.Index)
				Next
				If RowIdx.Count > 0 Then
					' Rows are processed top first, so each moved row takes a slot freed by the
					' row moved before it.
					RowIdx.Sort()
					' The block moves only when its top row is not already row 0.
					If RowIdx(0) > 0 Then
						For Each RowInd As Integer In RowIdx
							'
							'   Store the index of the current row
							Dim TarRow As DataGridViewRow = WrkGrd.Rows(RowInd)
							'
							'   Remove row from its current position and insert before
							WrkGrd.Rows.Remove(WrkGrd.Rows(RowInd))
							WrkGrd.Rows.Insert(RowInd - 1, TarRow)
							RowCor.Add(TarRow.Index)
						Next
						WrkGrd.CurrentCell = Nothing
						For Each RowInd As Integer In RowCor
							WrkGrd.Rows(RowInd).Selected = True
						Next
						WrkGrd.CurrentCell = WrkGrd(0, RowCor(0))
					End If
					'
					'   Scroll grid if necessary
					If RowIdx(0) - 1 < WrkGrd.FirstDisplayedScrollingRowIndex AndAlso WrkGrd.FirstDisplayedScrollingRowIndex > 0 Then
						WrkGrd.FirstDisplayedScrollingRowIndex -= 1
					End If
				End If
			End If
		End If
		Return
	End Sub

	'	Description:	Pastes cell-based clipboard data onto grid
	'	Arguments:		WrkGrd		data grid
	'	Returns:		Count of pasted cells
	<Extension()> _
	Public Function Paste(ByRef WrkGrd As DataGridView) As Integer
		Paste = 0
		If My.Computer.Clipboard.ContainsText() Then
			'
			'   Check if there is a selected cell in the output grid
			If WrkGrd.CurrentCell Is Nothing And WrkGrd.RowCount > 0 Then
				' With no current cell the paste is anchored at the top-left cell. With an empty
				' grid RowTop and ColTop stay 0.
				WrkGrd.CurrentCell = WrkGrd.Rows(0).Cells(0)
			End If
			'
			'   Breaks down the table into an array of lines from the cb
			Dim LinCur() As String
			Dim TexLin As Integer = 0
			Dim RowIni As Integer
			Dim ColIni As Integer
			Dim RowTop As Integer
			Dim ColTop As Integer
			Dim CbString As String = My.Computer.Clipboard.GetText()
			'
			If CbString.EndsWith(vbCrLf) Then
				' Drops the single trailing CR LF so the final line break does not turn into an
				' empty extra row.
				CbString = CbString.Substring(0, CbString.Length - 2)
			End If
			' Splitting on CR alone leaves the LF of each CR LF pair at the start of the next
			' line. The check inside the loop strips it from the first field.
			LinCur = CbString.Split(vbCr)
			RowIni = LinCur.Length
			For RowInd As Integer = 0 To RowIni - 1
				Dim ColCur() As String = LinCur(RowInd).Split(vbTab)
				TexLin = Math.Max(TexLin, ColCur.Length)
			Next
			If WrkGrd.RowCount > 0 Then
				RowTop = WrkGrd.CurrentCell.RowIndex
				' Turns RowIni into the number of rows to add: lines pasted minus rows from the
				' current row to the end. For example, 3 lines, RowCount 5 and current row 4 give
				' 3 - (5 - 4) = 2 new rows. RowCount includes any new-row placeholder.
				RowIni = RowIni - (WrkGrd.RowCount - WrkGrd.CurrentCell.RowIndex)
			Else
				RowIni = RowIni
			End If
			If WrkGrd.ColumnCount > 0 Then
				' Same sum for columns: the widest line's field count minus the columns from the
				' current column rightward. For example, 4 fields, 6 columns and current column 3
				' give 4 - (6 - 3) = 1 new column. Zero or a negative result adds nothing.
				ColIni = TexLin - (WrkGrd.ColumnCount - WrkGrd.CurrentCell.ColumnIndex)
				ColTop = WrkGrd.CurrentCell.ColumnIndex
			Else
				ColIni = TexLin
			End If
			' Commits any pending cell edit first, so an open editor cannot write its value over a
			' pasted cell afterwards.
			WrkGrd.EndEdit()
			WrkGrd.SuspendLayout()
			If ColIni > 0 Then
				For ColInd As Integer = 1 To ColIni
					WrkGrd.Columns.Add(DateTimeKey(Nothing), "")
				Next
			End If
			If RowIni > 0 Then
				WrkGrd.Rows.Add(RowIni)
				If WrkGrd.AllowUserToAddRows Then WrkGrd.Rows.Add()
			End If
			For RowInd As Integer = 0 To LinCur.Length - 1
				Dim ColCur() As String = LinCur(RowInd).Split(vbTab)
				For ColInd As Integer = 0 To ColCur.Length - 1
					'
					'   Remove delimiters and place into grid
					If ColCur(ColInd).StartsWith(vbLf) Then ColCur(ColInd) = ColCur(ColInd).Substring(1)
					' Surrounding double quotes are removed from a field, so a quoted multi-line
					' cell pastes as its bare text.
					If ColCur(ColInd).StartsWith("""") And ColCur(ColInd).EndsWith("""") Then
						ColCur(ColInd) = ColCur(ColInd).Substring(1, ColCur(ColInd).Length - 2)
					End If
					WrkGrd(ColTop + ColInd, RowTop + RowInd).Value = ColCur(ColInd)
					' Pasted cells are marked red; RowHasRed tests for this exact colour to find
					' rows touched by a paste.
					WrkGrd(ColTop + ColInd, RowTop + RowInd).Style.ForeColor = Color.Red
					' The return value counts the fields written, not the lines.
					Paste += 1
				Next
			Next
			WrkGrd.ResumeLayout()
			WrkGrd.Refresh()
		End If
		Return Paste
	End Function

	'	Description:	Prompts for the output of the grid
	'	Arguments:		PrcGrd		processing grid
	'	Returns:		Nothing
	<Extension()> _
	Public Sub PromptOutput(PrcGrd As DataGridView)
		'
		'   Prompt for the output method
		Dim ObjOpt As New PromptKeywordOptions(vbCrLf & "DS> Output")
		ObjOpt.Keywords.Add("Browser")
		ObjOpt.Keywords.Add("Copy")
		ObjOpt.Keywords.Add("Excel")
		ObjOpt.Keywords.Add("List")
		ObjOpt.Keywords.Add("Mtext")
		ObjOpt.Keywords.Add("Save")
		ObjOpt.Keywords.Add("Table")
		ObjOpt.Keywords.Add("Word")
		ObjOpt.Keywords.Add("None")
		' The last chosen output is stored and offered as the default next time. "None" matches no
		' case, so nothing is sent.
		ObjOpt.Keywords.Default = RegGetValue("ToolPac", "AppGenSet", "TblOut", "List")
		ObjOpt.AllowNone = True
		Dim ObjRes As PromptResult = ActEdt.GetKeywords(ObjOpt)
		If ObjRes.Status = PromptStatus.OK Or ObjRes.Status = PromptStatus.Keyword Then
			RegPutValue("ToolPac", "AppGenSet", "TblOut", ObjRes.StringResult)
			Select Case ObjRes.StringResult.ToUpper
				Case "BROWSER"
					SendToBrowser(PrcGrd)
				Case "COPY"
					SendToClipboard(PrcGrd)
				Case "EXCEL"
					SendToExcel(PrcGrd, True)
				Case "LIST"
					SendToList(PrcGrd)
				Case "MTEXT"
					SendToMtext(PrcGrd)
				Case "SAVE"
					SendToFile(PrcGrd)
				Case "TABLE"
					SendToTable(PrcGrd)
				Case "WORD"
					SendToWord(PrcGrd, True)
			End Select
		End If
	End Sub

	'	Description:	Reverts the order of items in a grid
	'	Arguments:		WrkGrd		processing grid
	'	Returns:		Nothing
	<Extension()> _
	Public Sub Reverse(ByRef WrkGrd As DataGridView)
		'
		'   Add a column to use to sort in reverse by its inverse index
		WrkGrd.Columns.Add("_TEMPSORT", "")
		For RowInd As Integer = 0 To WrkGrd.RowCount - 1
			' The index is zero-padded so text order matches numeric order. For example,
			' "00000009" sorts before "00000010".
			WrkGrd("_TEMPSORT", RowInd).Value = Format(RowInd, "00000000")
		Next
		WrkGrd.Sort(WrkGrd.Columns("_TEMPSORT"), ListSortDirection.Descending)
		' The temporary column was added last, so the last column is the one removed.
		WrkGrd.Columns.RemoveAt(WrkGrd.ColumnCount - 1)
		Return
	End Sub

	'	Description:	Adds a row to the grid
	'
	'	Arguments:		WrkGrd		data grid
	'	Returns:		Nothing
	<Extension()> _
	Public Sub RowAdd(ByRef WrkGrd As DataGridView)
		WrkGrd.Rows.Add()
		' Scrolls to the new last row and starts editing the current cell.
		WrkGrd.FirstDisplayedScrollingRowIndex = WrkGrd.RowCount - 1
		WrkGrd.BeginEdit(False)
		Return
	End Sub

	'	Description:	Deletes a row from the grid
	'	Arguments:		WrkGrd		data grid
	'	Returns:		Nothing
	<Extension()> _
	Public Sub RowDelete(ByRef WrkGrd As DataGridView)
		If WrkGrd.ActualRows > 0 Then
			' All rows selected clears the grid. With no full rows selected, the current cell's
			' row is removed.
			If WrkGrd.SelectedRows.Count = WrkGrd.Rows.Count Then
				'
				'   The whole grid is selected
				WrkGrd.Rows.Clear()
			Else
				If WrkGrd.SelectedRows.Count = 0 Then
					WrkGrd.Rows.RemoveAt(WrkGrd.CurrentCell.RowIndex)
				Else
					For Each TarRow As DataGridViewRow In WrkGrd.SelectedRows
						WrkGrd.Rows.Remove(TarRow)
					Next

				End If
			End If
		End If
		Return
	End Sub

	'	Description:	Verifies if row has any red values
	'	Arguments:		WrkGrd		work grid
	'					RowInd		row index
	'	Returns:		True if it has red, false otherwise
	<Extension()> _
	Public Function RowHasRed(ByVal WrkGrd As DataGridView, ByVal RowInd As Integer) As Boolean
		RowHasRed = False
		For ColInd As Integer = 0 To WrkGrd.ColumnCount - 1
			' Only cells whose colour is Color.Red itself match. A red built from RGB values is a
			' different Color and does not compare equal.
			If WrkGrd(ColInd, RowInd).Style.ForeColor = Color.Red Then
				RowHasRed = True
				Exit For
			End If
		Next
	End Function

	'	Description:	Inserts a row before the current row
	'	Arguments:		WrkGrd		data grid
	'	Returns:		Nothing
	<Extension()> _
	Public Sub RowInsert(ByRef WrkGrd As DataGridView)
		If WrkGrd.ActualRows > 0 Then
			' The new blank row takes the current row's index, pushing the current row down.
			WrkGrd.Rows.Insert(WrkGrd.CurrentCell.RowIndex)
		End If
	End Sub

	'	Description:	Records the selected rows in a grid
	'	Arguments:		WrkGrd		work grid
	'	Returns:		New array containing the row indices
	<Extension()> _
	Public Function Selected(ByVal WrkGrd As DataGridView) As List(Of Integer)
		Selected = New List(Of Integer)
		Dim SelCel As Integer = WrkGrd.SelectedCells.Count
		If SelCel > 0 Then
			For CelInd As Integer = 0 To SelCel - 1
				' Each row index appears once, in selection-collection order, not sorted.
				If Not Selected.Contains(WrkGrd.SelectedCells(CelInd).RowIndex) Then Selected.Add(WrkGrd.SelectedCells(CelInd).RowIndex)
			Next
		End If
		Return Selected
	End Function

	'	Description:	Sends the grid array to a browser
	'	Arguments:		WrkGrd		processing grid
	'	Outputs:		Project files
	'	Returns:		Nothing
	<Extension()> _
	Public Sub SendToBrowser(WrkGrd As DataGridView)
		If WrkGrd.ActualRows > 0 Then
			Dim TmpFil As String
			Dim TxtOut As System.IO.StreamWriter
			Dim HasRow As Boolean = WrkGrd.RowHeadersVisible
			'
			WrkGrd.RowHeadersVisible = False
			WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
			Dim HtmSrc As String = "<html>"
			HtmSrc &= "<head><title>" & WrkGrd.Tag.ToString.Replace(vbCrLf, "") & "</title></head>"
			HtmSrc &= "<body 'align='center' style='font-family: " & WrkGrd.DefaultCellStyle.Font.Name & "; font-size: " & WrkGrd.DefaultCellStyle.Font.Size.ToString & "pt;'>"
			HtmSrc &= "<div align='center'>"
			If SupExtStrings.IsValid(WrkGrd.Tag.ToString) Then
				HtmSrc &= "<b>" & WrkGrd.Tag.ToString.Replace(vbCrLf, "<br>") & "</b><br>"
			End If
			HtmSrc &= "<b>" & DwgFull(ActEdt) & "</b><br>"
			HtmSrc &= Format(Now, "Long Date") & "  " & Format(Now, "Long Time") & "<br>"
			HtmSrc &= "<br>"
			HtmSrc &= GridToHtml(WrkGrd, "", 0, Nothing)
			HtmSrc &= "</div></body></html>"
			'
			'   Gets a filename in the temporary folder
			TmpFil = System.IO.Path.GetTempPath() & "default.htm"
			TxtOut = New System.IO.StreamWriter(TmpFil, False, System.Text.Encoding.Default)
			'
			'   Writes the HTML string to the file and closes it
			Using (TxtOut)
				TxtOut.Write(HtmSrc)
				TxtOut.Close()
			End Using
			WrkGrd.RowHeadersVisible = HasRow
			'
			'   Starts the navigator with the file
			' Mono 6.8 finds the desktop's opener (xdg-open) for a document but never starts it, so on Unix
			' what Mono can't start goes to xdg-open by name.
			Try
				System.Diagnostics.Process.Start(TmpFil)
			Catch ex As Win32Exception When Environment.OSVersion.Platform = PlatformID.Unix
				System.Diagnostics.Process.Start("xdg-open", """" & TmpFil & """")
			End Try
		End If
	End Sub

	'	Description:	Sends the grid array to the clipboard in a Tabbed format
	'	Arguments:		WrkGrd		processing grid
	'	Outputs:		Project files
	'	Returns:		Nothing
	<Extension()> _
	Public Sub SendToClipboard(WrkGrd As DataGridView)
		If WrkGrd.ActualRows > 0 Then
			'
			'   Environment variables
			WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
			Dim HasMul As Boolean = WrkGrd.MultiSelect
			Dim ModSel As DataGridViewSelectionMode
			Dim HasRow As Boolean = WrkGrd.RowHeadersVisible
			Dim CpyMod As DataGridViewClipboardCopyMode = WrkGrd.ClipboardCopyMode
			Dim CopRow As Integer
			'
			'   Reset values to capture all data as rows
			WrkGrd.RowHeadersVisible = False
			WrkGrd.MultiSelect = True
			ModSel = WrkGrd.SelectionMode
			' Full-row selection with headers included copies every data row with its column
			' headers. Row headers are hidden so their column is left out.
			WrkGrd.SelectionMode = DataGridViewSelectionMode.FullRowSelect
			WrkGrd.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
			' CopRow is the index of the last data row, so the new-row placeholder is never
			' selected.
			CopRow = IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 2, WrkGrd.RowCount - 1)
			For RowInd As Integer = 0 To CopRow
				WrkGrd.Rows(RowInd).Selected = True
			Next
			Dim GrdCli As DataObject = WrkGrd.GetClipboardContent()
			'
			'   Copies data to clipboard
			Clipboard.SetDataObject(GrdCli, True)
			'
			'   Restores initial values
			WrkGrd.RowHeadersVisible = HasRow
			WrkGrd.MultiSelect = HasMul
			WrkGrd.SelectionMode = ModSel
			WrkGrd.ClipboardCopyMode = CpyMod
			WrkGrd.ClearSelection()
		End If
	End Sub

	'	Description:	Sends the grid array to a spreadsheet
	'	Arguments:		WrkGrd		processing grid
	'	Outputs:		Project files
	'	Returns:		Nothing
	<Extension()> _
	Public Sub SendToExcel(WrkGrd As DataGridView, Optional HiQual As Boolean = False)
		If WrkGrd.ActualRows > 0 Then
			Dim ColCnt As Integer
			Dim RowCnt As Integer
			Dim ForNam As String
			Dim FonSiz As Integer
			Dim ExaRun As Boolean
			WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
			ExaRun = False

			' On Error Resume Next stays in force for the rest of this procedure, so any failing
			' automation call is skipped and execution continues.
			On Error Resume Next
			Dim ExlApp As Object = GetObject(, "Excel.Application")
			If Err.Number = 0 Then
				ExaRun = True
			Else
				' With no running Excel, a new visible instance is started with a fresh workbook.
				ExlApp = CreateObject("Excel.Application", "")
				ExlApp.Application.Visible = True
				ExlApp.Workbooks.Add()
				ExaRun = True
			End If
			Err.Clear()

			If ExaRun Then
				'
				'   Use Hi Quality output
				If HiQual Then
					' Calculation, screen updating, interaction and alerts are switched off while
					' cells are written, and restored after the last row.
					ExlApp.Calculation = -4135
					ExlApp.ScreenUpdating = False
					ExlApp.Interactive = False
					ExlApp.DisplayAlerts = False
					ForNam = WrkGrd.DefaultCellStyle.Font.Name
					FonSiz = WrkGrd.DefaultCellStyle.Font.Size
					' Output starts at the active selection's row and column, and StaCol counts
					' only visible columns, so hidden columns leave no gaps.
					RowCnt = ExlApp.Selection.Row
					ColCnt = ExlApp.Selection.Column
					Dim StaCol As Integer = 0
					For ColInd As Integer = 0 To WrkGrd.ColumnCount - 1
						If WrkGrd.Columns(ColInd).Visible Then
							ExlApp.Cells(RowCnt, ColCnt + StaCol).Activate()
							ExlApp.ActiveCell.WrapText = False
							ExlApp.ActiveCell.HorizontalAlignment = -4108
							ExlApp.ActiveCell.NumberFormat = "@"
							ExlApp.ActiveCell.Value = WrkGrd.Columns(ColInd).HeaderText
							' Column width follows the grid width. For example, a 100-pixel column
							' gives width 15.
							ExlApp.ActiveCell.ColumnWidth = WrkGrd.Columns(ColInd).Width * 0.15
							ExlApp.ActiveCell.Font.Name = ForNam
							ExlApp.ActiveCell.Font.Size = FonSiz
							ExlApp.ActiveCell.Font.Bold = True
							StaCol += 1
						End If
					Next

					RowCnt += 1
					Dim CelVal As String
					Dim CelClr As Color
					Dim ForObj As Object
					Dim BmSour As Bitmap
					Dim ImaPat As String
					Dim PicWid As Single
					Dim PicHei As Single
					Dim PicTop As Single
					Dim PicLef As Single

					'   Initiate the progress bar
					Dim MaxRow As Integer = IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount)
					ProgressInit(ActEdt, "Processing: ", MaxRow)
					For RowInd As Integer = 0 To MaxRow - 1
						If WrkGrd.Rows(RowInd).Visible Then
							StaCol = 0
							For ColInd As Integer = 0 To WrkGrd.ColumnCount - 1
								If WrkGrd.Columns(ColInd).Visible Then
									ExlApp.Cells(RowCnt, ColCnt + StaCol).Activate()
									ExlApp.ActiveCell.Font.Name = ForNam
									ExlApp.ActiveCell.Font.Size = FonSiz
									'
									'   Use the defined cell type for alignment adjustments
									If WrkGrd.Columns(ColInd).CellType IsNot GetType(DataGridViewImageCell) Then
										CelClr = WrkGrd(ColInd, RowInd).Style.ForeColor
										' Pure black is left to the Excel default colour. Any
										' other colour is passed as an RGB integer.
										If CelClr.R <> 0 OrElse CelClr.G <> 0 OrElse CelClr.B <> 0 Then ExlApp.ActiveCell.Font.Color = RGB(CelClr.R, CelClr.G, CelClr.B)
										If WrkGrd.Columns(ColInd).DefaultCellStyle.Font IsNot Nothing Then
											If WrkGrd.Columns(ColInd).DefaultCellStyle.Font.Name <> ForNam Then ExlApp.ActiveCell.Font.Name = WrkGrd.Columns(ColInd).DefaultCellStyle.Font.Name
										End If
									End If
									Select Case WrkGrd.Columns(ColInd).DefaultCellStyle.Alignment
										Case DataGridViewContentAlignment.BottomCenter
										Case DataGridViewContentAlignment.BottomLeft
										Case DataGridViewContentAlignment.BottomRight
										Case DataGridViewContentAlignment.MiddleCenter
											ExlApp.ActiveCell.HorizontalAlignment = -4108
										Case DataGridViewContentAlignment.MiddleLeft
											ExlApp.ActiveCell.HorizontalAlignment = -4131
										Case DataGridViewContentAlignment.MiddleRight
											ExlApp.ActiveCell.HorizontalAlignment = -4152
										Case DataGridViewContentAlignment.TopCenter
										Case DataGridViewContentAlignment.TopLeft
										Case DataGridViewContentAlignment.TopRight
									End Select
									If WrkGrd.Columns(ColInd).CellType Is GetType(DataGridViewCheckBoxCell) Then
										' True and any other value are shown as two different
										' characters in the Wingdings font.
										ExlApp.ActiveCell.Font.Name = "Wingdings"
										If WrkGrd(ColInd, RowInd).Value = True Then
											ExlApp.ActiveCell.Value = "ý"
										Else
											ExlApp.ActiveCell.Value = "¨"
										End If
									ElseIf WrkGrd.Columns(ColInd).CellType Is GetType(DataGridViewImageCell) Or WrkGrd(ColInd, RowInd).Value.GetType.Name = "Bitmap" Then
										BmSour = WrkGrd(ColInd, RowInd).Value
										' Each image goes through the same temporary file, which
										' is deleted right after insertion.
										ImaPat = Path.GetTempPath() & "tempfile.bmp"
										BmSour.Save(ImaPat)
										' The picture is inserted at 75% of the bitmap size, for
										' example 32 × 32 pixels as 24 × 24, centred across the
										' cell and 2 below its top.
										PicWid = BmSour.Width * 0.75
										PicHei = BmSour.Height * 0.75
										'
										PicLef = ExlApp.ActiveCell.Left + ExlApp.ActiveCell.Width / 2 - PicWid / 2
										PicTop = ExlApp.ActiveCell.Top + 2
										ExlApp.ActiveSheet.Shapes.AddPicture(ImaPat, False, True, PicLef, PicTop, PicWid, PicHei)
										'
										'   Delete the temporary file
										File.Delete(ImaPat)
									Else
										ExlApp.ActiveCell.Value = WrkGrd(ColInd, RowInd).FormattedValue.ToString.Trim
									End If
									StaCol += 1
								End If
							Next
							RowCnt += 1
						End If
						ProgressBump(ActEdt)
					Next
					ExlApp.ActiveSheet.Columns.AutoFit
					ExlApp.Cells(RowCnt, ColCnt + StaCol).Activate()
					ExlApp.DisplayAlerts = True
					ExlApp.Interactive = True
					ExlApp.Calculation = -4105
					ExlApp.ScreenUpdating = True
					ProgressStop(ActEdt)

				Else

					' Without HiQual, the grid goes through the clipboard and is pasted at the
					' current sheet selection.
					SendToClipboard(WrkGrd)
					ExlApp.ActiveSheet.Paste
					ExlApp.Selection.Font.Name = WrkGrd.Font.Name
					ExlApp.Selection.Font.Size = WrkGrd.Font.Size
					ExlApp.Selection.Columns.AutoFit

				End If
			End If
			ExlApp = Nothing
		End If
		Return
	End Sub

	'	Description:	Sends the grid array to a file
	'	Arguments:		WrkGrd		processing grid
	'	Outputs:		report file
	'	Returns:		Nothing
	<Extension()> _
	Public Sub SendToFile(WrkGrd As DataGridView)
		If WrkGrd.ActualRows > 0 Then
			WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
			'
			'Create the new instance of the SaveFileDialog class.
			Dim FlgSav As New SaveFileDialog()
			'
			FlgSav.Title = "Save Grid Contents"
			FlgSav.Filter = "Comma Separated Values (*.csv)|*.csv|Hypertext Markup Language (*.htm)|*.htm|Extensible Markup Language (*.xml)|*.xml"
			FlgSav.FilterIndex = 1
			FlgSav.OverwritePrompt = False
			If FlgSav.ShowDialog() = DialogResult.OK Then
				Dim UsrFil As String = FlgSav.FileName
				If SupExtStrings.IsValid(UsrFil) Then
					Dim OutStr As String = ""
					' The chosen extension selects the format; any other extension writes nothing.
					' An existing file is replaced without a prompt.
					Select Case Path.GetExtension(UsrFil).ToUpper
						Case ".CSV"
							OutStr = GridToCSV(WrkGrd)
							My.Computer.FileSystem.WriteAllText(UsrFil, OutStr, False)
						Case ".HTM"
							OutStr = GridToHtml(WrkGrd, "", 0, Nothing)
							My.Computer.FileSystem.WriteAllText(UsrFil, OutStr, False)
						Case ".XML"
							OutStr = GridToXML(WrkGrd)
							My.Computer.FileSystem.WriteAllText(UsrFil, OutStr, False)
					End Select
				End If
			End If
		End If
		Return
	End Sub

	'	Description:	Sends the grid array to the editor in a tabbed list
	'	Arguments:		WrkGrd		processing grid
	'	Outputs:		Project files
	'	Returns:		Nothing
	<Extension()> _
	Public Sub SendToList(WrkGrd As DataGridView)
		If WrkGrd.ActualRows > 0 Then
			WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
			'
			'   Reset column widths
			Dim ColWid As New List(Of Integer)
			For ColInd As Integer = 0 To WrkGrd.ColumnCount - 1
				Dim MaxLen As Integer = 0
				For RowInd As Integer = 0 To WrkGrd.RowCount - 1
					If WrkGrd(ColInd, RowInd).Value IsNot Nothing Then MaxLen = Math.Max(MaxLen, WrkGrd(ColInd, RowInd).Value.ToString.Length)
				Next
				' Widths come from the longest value plus 2 and ignore header length. For example,
				' with "ABCD" as the longest value, width 6 cuts "Description" to "Descri".
				ColWid.Add(MaxLen + 2)
			Next
			EchoString(ActEdt, Nothing, True)
			' A nonzero Tag length prints the title with a dashed underline of the same length.
			If WrkGrd.Tag.Length Then
				EchoString(ActEdt, CStr(WrkGrd.Tag), True)
				EchoString(ActEdt, StrDup(WrkGrd.Tag.Length, "-"), True)
			End If
			Dim RowStr As String = ""
			'
			'   Format header line
			Dim ColSiz As Integer
			Dim ColMax As Integer
			Dim HdrCur As String
			Dim OutCur As String
			For ColInd As Integer = 0 To WrkGrd.ColumnCount - 1
				HdrCur = WrkGrd.Columns(ColInd).HeaderText
				OutCur = LSet(HdrCur, ColWid(ColInd))
				RowStr &= OutCur
			Next
			EchoString(ActEdt, RowStr, True)
			For RowInd = 0 To WrkGrd.RowCount - 1
				RowStr = ""
				For ColInd = 0 To WrkGrd.ColumnCount - 1
					If WrkGrd(ColInd, RowInd).Value IsNot Nothing Then
						Dim ColTxt As String = WrkGrd(ColInd, RowInd).Value.ToString
						OutCur = LSet(ColTxt, ColWid(ColInd))
						RowStr &= OutCur
					Else
						RowStr &= StrDup(ColWid(ColInd), " ")
					End If
				Next
				EchoString(ActEdt, RowStr, True)
			Next
		End If
		Return
	End Sub

	'	Description:	Sends the grid array to a MText entity for processing
	'	Arguments:		WrkGrd		processing grid
	'	Outputs:		Project files
	'	Returns:		Nothing
	<Extension()> _
	Public Sub SendToMtext(WrkGrd As DataGridView)
		If WrkGrd.ActualRows > 0 Then
			Dim DlgFrm As Form = Nothing
			Dim CelVal As String
			'
			If WrkGrd.Parent IsNot Nothing Then
				' The form is hidden and disabled during the point pick and restored afterwards.
				DlgFrm = WrkGrd.FindForm
				DlgFrm.Hide()
				DlgFrm.Enabled = False
			End If
			'
			CelVal = ""
			If WrkGrd.Tag IsNot Nothing Then
				CelVal &= WrkGrd.Tag & "\P"
			End If
			For RowInd As Integer = 0 To WrkGrd.ActualRows - 1
				Dim CelTmp As String = ""
				For ColInd As Integer = 0 To WrkGrd.ColumnCount - 1
					CelTmp &= IIf(ColInd > 0, vbTab, "")
					CelTmp &= System.Convert.ToString(WrkGrd(ColInd, RowInd).Value)
				Next
				CelVal &= CelTmp
				' Rows are joined with "\P", the MText paragraph break, and cells with tabs. Any
				' Tag text goes first as its own paragraph.
				CelVal &= IIf(RowInd < WrkGrd.ActualRows - 1, "\P", "")
			Next
			'
			'   Now ask for an insertion point
			Dim ObjOpt As New PromptPointOptions(vbCrLf & "DS> Upper Left Corner:")
			Dim ObjRes As PromptPointResult = ActEdt.GetPoint(ObjOpt)
			If ObjRes.Status = PromptStatus.OK Then
				'
				'   The PromptPointResult.Value property represents the UCS coordinates of the selected point,
				'   but if the current viewport is in page view (in layout), then the z value of this point is
				'   relative to the  paperspace UCS.
				Dim InsPnt As Point3d = ObjRes.Value
				Dim CurDwg As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
				Using OpeTrn As Transaction = CurDwg.TransactionManager.StartTransaction()
					' Open the Block table record Model space for write
					Dim BlkTbl As BlockTable = CurDwg.BlockTableId.GetObject(OpenMode.ForWrite)
					Dim BlkRec As BlockTableRecord = OpeTrn.GetObject(CurDwg.CurrentSpaceId, OpenMode.ForWrite)
					'
					' Create the MText object and add it to the drawing
					Using AcaMtx As New MText
						'
						' Assign the MText entity the properties matching the table
						AcaMtx.SetDatabaseDefaults(CurDwg)
						AcaMtx.Location = InsPnt
						AcaMtx.Attachment = AttachmentPoint.TopLeft
						' Width 0 keeps the text from wrapping. After the entity is in the
						' database, its measured ActualWidth plus 5% becomes the width; for
						' example, 40 becomes 42.
						AcaMtx.Width = 0
						AcaMtx.Contents = CelVal
						BlkRec.AppendEntity(AcaMtx)
						OpeTrn.AddNewlyCreatedDBObject(AcaMtx, True)
						AcaMtx.Width = AcaMtx.ActualWidth * 1.05
					End Using
					OpeTrn.Commit()
				End Using
			End If
			'
			If WrkGrd.Parent IsNot Nothing Then
				'
				DlgFrm.Enabled = True
				DlgFrm.Show()
			End If
		End If
		Return
	End Sub

	'	Description:	Sends the grid array to a table entity
	'	Arguments:		WrkGrd		processing grid
	'				BlkScl		scale of the block cells (0 fits each block to its cell)
	'	Outputs:		Project files
	'	Returns:		ObjectId of the new table
	<Extension()> _
	Public Function SendToTable(WrkGrd As DataGridView, Optional BlkScl As Double = 0) As ObjectId
		SendToTable = ObjectId.Null
		If WrkGrd.ActualRows > 0 Then
			WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
			Dim FrmMai As Form = Nothing
			'
			If WrkGrd.Parent IsNot Nothing Then
				FrmMai = WrkGrd.FindForm
				If FrmMai IsNot Nothing Then
					FrmMai.Hide()
					FrmMai.Enabled = False
				End If
			End If
			'   Now ask for an insertion point
			Dim ObjOpt As New PromptPointOptions(vbCrLf & "DS> Pick Upper Left Corner:")
			Dim ObjRes As PromptPointResult = ActEdt.GetPoint(ObjOpt)
			If ObjRes.Status = PromptStatus.OK Then
				'
				'   The PromptPointResult.Value property represents the UCS coordinates of the selected point,
				'   but if the current viewport is in page view (in layout), then the z value of this point is
				'   relative to the  paperspace UCS.
				Dim InsPnt As Point3d = ObjRes.Value
				Dim CurDwg As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
				Using OpeTrn As Transaction = CurDwg.TransactionManager.StartTransaction()
					' Open the Block table record Model space for write
					Dim BlkTbl As BlockTable = OpeTrn.GetObject(CurDwg.BlockTableId, OpenMode.ForWrite)
					Dim BlkRec As BlockTableRecord = OpeTrn.GetObject(CurDwg.CurrentSpaceId, OpenMode.ForWrite)
					Dim TblSty As TableStyle = OpeTrn.GetObject(CurDwg.Tablestyle, OpenMode.ForRead)
					Dim HeaSiz As Integer = 0
					Dim ValRow As Integer = IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount)
					Dim ValCol As Integer = WrkGrd.ColumnCount
					Dim TxtSiz As Double = TblSty.TextHeight(RowType.DataRow)
					'
					'   Calculate actual number of rows to add based on heading
					If Not TblSty.IsTitleSuppressed Then
						' The table needs the data rows plus one for the title and one for the
						' header when each is shown. For example, 5 data rows with both shown give
						' 7 rows, with data starting at HeaSiz = 2.
						ValRow += 1
						HeaSiz += 1
					End If
					If Not TblSty.IsHeaderSuppressed And WrkGrd.ColumnHeadersVisible Then
						ValRow += 1
						HeaSiz += 1
					End If
					Dim DgvCol(ValCol - 1) As Integer
					'
					' Create the Table object and add it to the drawing
					Using TrdTab As New Table
						'
						' Assign the Table entity the properties matching the table
						TrdTab.SetDatabaseDefaults(CurDwg)
						' Rows and columns are inserted only to make up the difference from what
						' the new table already has after SetDatabaseDefaults.
						TrdTab.InsertRows(1, 1, ValRow - TrdTab.Rows.Count)
						TrdTab.InsertColumns(1, 1, ValCol - TrdTab.Columns.Count)
						TrdTab.Position = InsPnt
						If Not TblSty.IsTitleSuppressed Then
							TrdTab.Cells(0, 0).TextString = WrkGrd.Tag.ToString
							TrdTab.Rows(0).Height = TblSty.TextHeight(RowType.TitleRow) * 1.5
						End If
						If Not TblSty.IsHeaderSuppressed And WrkGrd.ColumnHeadersVisible Then
							For ColInd As Integer = 0 To ValCol - 1
								Dim HdrCur As String = WrkGrd.Columns(ColInd).HeaderText
								TrdTab.Cells(HeaSiz - 1, ColInd).TextString = HdrCur
								DgvCol(ColInd) = HdrCur.Length
							Next
						End If
						'
						'   Loop for every record in table
						For RowInd = 0 To WrkGrd.RowCount - 1
							For ColInd As Integer = 0 To ValCol - 1
								If WrkGrd(ColInd, RowInd).Value IsNot Nothing Then
									Dim BlkNam As String
									Dim CelCol As Color = Nothing
									Dim CelTxt As String = WrkGrd(ColInd, RowInd).FormattedValue.ToString
									'
									If CelTxt.StartsWith("<<") And CelTxt.EndsWith(">>") And CelTxt <> "<<>>" Then
										BlkNam = CelTxt.Substring(2, CelTxt.Length - 4)
										SetBlock(TrdTab, HeaSiz + RowInd, ColInd, BlkNam, BlkScl)
									Else
										TrdTab.Cells(HeaSiz + RowInd, ColInd).TextString = CelTxt
										TrdTab.Cells(HeaSiz + RowInd, ColInd).Alignment = Data2Acad(WrkGrd.Columns(ColInd).DefaultCellStyle.Alignment)
										' A black grid colour is written as colour index 7 rather
										' than as an RGB black.
										If IsBlack(WrkGrd(ColInd, RowInd).Style.ForeColor) Then
											TrdTab.Cells(HeaSiz + RowInd, ColInd).ContentColor = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, 7)
										Else
											TrdTab.Cells(HeaSiz + RowInd, ColInd).ContentColor = System2Color(WrkGrd(ColInd, RowInd).Style.ForeColor)
										End If
										DgvCol(ColInd) = Math.Max(DgvCol(ColInd), CelTxt.Length)
										'
										'   Place the background color of the grid cell in the table cell
										CelCol = WrkGrd.Rows(RowInd).Cells(ColInd).Style.BackColor
										' Background colour is copied only when it is neither
										' white nor black.
										If Not IsWhite(CelCol) And Not IsBlack(CelCol) Then
											TrdTab.Cells(HeaSiz + RowInd, ColInd).BackgroundColor = Teigha.Colors.Color.FromRgb(CelCol.R, CelCol.G, CelCol.B)
										End If
									End If
								End If
							Next
						Next
						' This sets every heading row, including the title row, to 1.2 times the
						' data text height, replacing the title height set earlier.
						For RowInd = 0 To HeaSiz - 1
							TrdTab.Rows(RowInd).Height = TxtSiz * 1.2
						Next
						For ColInd = 0 To ValCol - 1
							' Width grows with the longest text in the column. For example, 10
							' characters at text height 2.5 give 10 * 2.75 + 2.5 = 30.
							TrdTab.Columns(ColInd).Width = DgvCol(ColInd) * (TxtSiz * 1.1) + TxtSiz
						Next
						' The layout is generated before the table is added to the current space
						' and committed.
						TrdTab.GenerateLayout()
						BlkRec.AppendEntity(TrdTab)
						OpeTrn.AddNewlyCreatedDBObject(TrdTab, True)
						SendToTable = TrdTab.ObjectId
						OpeTrn.Commit()
					End Using
				End Using
				Redraw(ActEdt, Nothing, 1)
			End If
			If WrkGrd.Parent IsNot Nothing Then
				FrmMai.Enabled = True
				FrmMai.Show()
			End If
		End If
		Return SendToTable
	End Function

	'	Description:	Sends the grid array to a document
	'	Arguments:		WrkGrd		processing grid
	'	Outputs:		Project files
	'	Returns:		Nothing
	<Extension()> _
	Public Sub SendToWord(WrkGrd As DataGridView, Optional HiQual As Boolean = False)
		If WrkGrd.ActualRows > 0 Then
			Dim ForNam As String
			Dim FonSiz As Integer
			Dim ExaRun As Boolean
			WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
			ExaRun = False
			'
			On Error Resume Next
			' Reuses a running Word instance, or starts a visible one with a new document. Errors
			' are then skipped for the rest of the procedure.
			Dim WrdApp As Object = GetObject(, "Word.Application")
			If Err.Number = 0 Then
				ExaRun = True
			Else
				WrdApp = CreateObject("Word.Application", "")
				WrdApp.Application.Visible = True
				WrdApp.Documents.Add()
				ExaRun = True
			End If
			Err.Clear()

			If ExaRun Then
				'
				'   Use Hi Quality output
				If HiQual Then
					Dim ColCnt As Integer = 0
					For ColInd As Integer = 0 To WrkGrd.ColumnCount - 1
						If WrkGrd.Columns(ColInd).Visible Then ColCnt += 1
					Next
					' The table always has the data rows plus one header row. With the placeholder
					' present, RowCount already equals data rows + 1.
					Dim RowCnt As Integer = IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount, WrkGrd.RowCount + 1)
					Dim Ran As Object = WrdApp.Selection.Range
					Dim Tabl As Object = WrdApp.ActiveDocument.Tables.Add(Ran, RowCnt, ColCnt, , 1)
					Tabl.Borders.InsideLineStyle = 1
					Tabl.Borders.OutsideLineStyle = 1

					ForNam = WrkGrd.DefaultCellStyle.Font.Name
					FonSiz = WrkGrd.DefaultCellStyle.Font.Size
					Dim StaCol As Integer = 0
					For ColInd As Integer = 0 To WrkGrd.ColumnCount - 1
						If WrkGrd.Columns(ColInd).Visible Then
							Tabl.Cell(1, StaCol + 1).Range.Text = WrkGrd.Columns(ColInd).HeaderText
							Tabl.Cell(1, StaCol + 1).Range.Font.Name = ForNam
							Tabl.Cell(1, StaCol + 1).Range.Font.Size = FonSiz
							Tabl.Cell(1, StaCol + 1).Range.Font.Bold = True
							StaCol += 1
						End If
					Next

					'   Data rows start below the header row
					Dim RowCur As Integer = 2
					Dim CelVal As String
					Dim CelClr As Color
					Dim ForObj As Object
					Dim BmSour As Bitmap
					Dim ImaPat As String
					'   Initiate the progress bar
					Dim MaxRow As Integer = IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount)
					ProgressInit(ActEdt, "Processing: ", MaxRow)
					For RowInd As Integer = 0 To MaxRow - 1
						If WrkGrd.Rows(RowInd).Visible Then
							StaCol = 0
							For ColInd As Integer = 0 To WrkGrd.ColumnCount - 1
								If WrkGrd.Columns(ColInd).Visible Then
									Tabl.Cell(RowCur, StaCol + 1).Range.Font.Name = ForNam
									Tabl.Cell(RowCur, StaCol + 1).Range.Font.Size = FonSiz
									'
									'   Use the defined cell type for alignment adjustments
									If WrkGrd.Columns(ColInd).CellType IsNot GetType(DataGridViewImageCell) Then
										CelClr = WrkGrd(ColInd, RowInd).Style.ForeColor
										If CelClr.R <> 0 OrElse CelClr.G <> 0 OrElse CelClr.B <> 0 Then Tabl.Cell(RowCur, StaCol + 1).Range.Font.Color = RGB(CelClr.R, CelClr.G, CelClr.B)
										If WrkGrd.Columns(ColInd).DefaultCellStyle.Font IsNot Nothing Then
											If WrkGrd.Columns(ColInd).DefaultCellStyle.Font.Name <> ForNam Then Tabl.Cell(RowCur, StaCol + 1).Range.Font.Name = WrkGrd.Columns(ColInd).DefaultCellStyle.Font.Name
										End If
									End If
									If WrkGrd.Columns(ColInd).CellType Is GetType(DataGridViewCheckBoxCell) Then
										Tabl.Cell(RowCur, StaCol + 1).Range.Font.Name = "Wingdings"
										If WrkGrd(ColInd, RowInd).Value = True Then
											Tabl.Cell(RowCur, StaCol + 1).Range.Text = "ý"
										Else
											Tabl.Cell(RowCur, StaCol + 1).Range.Text = "¨"
										End If
									ElseIf WrkGrd.Columns(ColInd).CellType Is GetType(DataGridViewImageCell) Then
										BmSour = WrkGrd(ColInd, RowInd).Value
										ImaPat = Path.GetTempPath() & "tempfile.bmp"
										BmSour.Save(ImaPat)
										ForObj = Tabl.Cell(RowCur, StaCol + 1).Range
										WrdApp.ActiveDocument.InlineShapes.AddPicture(ImaPat, False, True, ForObj)
										'
										'   Delete the temporary file
										File.Delete(ImaPat)
									Else
										Tabl.Cell(RowCur, StaCol + 1).Range.Text = WrkGrd(ColInd, RowInd).FormattedValue.ToString.Trim
									End If
									StaCol += 1
								End If
							Next
							RowCur += 1
						End If
						ProgressBump(ActEdt)
						' DoEvents after each row keeps the host responsive during long exports.
						DoEvents()
					Next
					Tabl.Columns.AutoFit()
					ProgressStop(ActEdt)
				Else
					' Without HiQual, the clipboard copy is pasted after the collapsed selection
					' in Word.
					SendToClipboard(WrkGrd)
					WrdApp.Selection.Font.Name = WrkGrd.Font.Name
					WrdApp.Selection.Font.Size = WrkGrd.Font.Size
					WrdApp.Selection.Collapse(Direction:=1)
					WrdApp.Selection.Paste
				End If
			End If
			WrdApp = Nothing
		End If
		Return
	End Sub

	'	Description:	Sorts the grid array using the column index
	'	Arguments:		WrkGrd		processing grid
	'	Returns:		Nothing
	<Extension()> _
	Public Sub Sort(WrkGrd As DataGridView, ByVal ColInd As Integer, Optional ByVal SrtDir As String = "A")
		' Sorting is skipped when there are fewer than two data rows.
		If WrkGrd.ActualRows > 1 Then
			' Only "A" or "D" sort; any other direction string leaves the order unchanged.
			If SrtDir = "A" Then
				WrkGrd.Sort(WrkGrd.Columns(ColInd), ListSortDirection.Ascending)
			ElseIf SrtDir = "D" Then
				WrkGrd.Sort(WrkGrd.Columns(ColInd), ListSortDirection.Descending)
			End If
		End If
	End Sub

	'	Description:	Sorts the grid array using the column name
	'	Arguments:		WrkGrd		processing grid
	'	Returns:		Nothing
	<Extension()> _
	Public Sub Sort(WrkGrd As DataGridView, ByVal ColNam As String, Optional ByVal SrtDir As String = "A")
		If WrkGrd.ActualRows > 1 Then
			If SrtDir = "A" Then
				WrkGrd.Sort(WrkGrd.Columns(ColNam), ListSortDirection.Ascending)
			ElseIf SrtDir = "D" Then
				WrkGrd.Sort(WrkGrd.Columns(ColNam), ListSortDirection.Descending)
			End If
		End If
	End Sub

	'	Description:	Loads a generic table from CSV file
	'	Arguments:		WrkGrd		work grid
	'	Returns:		True or False depending on result
	Private Function CSVToGrid(WrkGrd As DataGridView, FilNam As String) As Boolean
		CSVToGrid = False
		' No exception is caught, so a failed read raises an error rather than returning False.
		Using FlgRdr As New StreamReader(FilNam)
			'
			'   Reads the entire file to a string
			Dim MaxCol As Integer = 0
			Dim RowCnt As Integer
			Dim RowStr As String = FlgRdr.ReadToEnd
			Dim ColVal() As String
			FlgRdr.Close()
			'
			If RowStr.EndsWith(vbCrLf) Then
				RowStr = RowStr.Substring(0, RowStr.Length - 2)
			End If
			Dim RowAry() As String = RowStr.Split(vbCr)
			RowCnt = RowAry.Length
			For RowInd As Integer = 0 To RowCnt - 1
				' Every comma separates fields. The LF left at the start of each line after the
				' first is removed by Trim below.
				ColVal = RowAry(RowInd).Split(",")
				MaxCol = Math.Max(MaxCol, ColVal.Length)
			Next
			WrkGrd.SuspendLayout()
			WrkGrd.Columns.Clear()
			WrkGrd.Rows.Clear()
			For ColInd As Integer = 1 To MaxCol
				WrkGrd.Columns.Add(DateTimeKey(Nothing), "")
			Next
			WrkGrd.Rows.Add(RowCnt)
			For RowInd = 0 To RowCnt - 1
				ColVal = RowAry(RowInd).Split(",")
				For ColInd As Integer = 0 To ColVal.Length - 1
					WrkGrd(ColInd, RowInd).Value = ColVal(ColInd).Trim
				Next
			Next
			WrkGrd.ResumeLayout()
			WrkGrd.Refresh()
			CSVToGrid = True
		End Using
	End Function

	'	Description:	Translates grid alignment to table cell alignment
	'	Arguments:		CelAli  DataGridView Alignment
	'	Outputs:		None
	'	Returns:		Table cell alignment
	Private Function Data2Acad(CelAli As DataGridViewContentAlignment) As CellAlignment
		' NotSet and any unmatched value give MiddleLeft.
		Data2Acad = CellAlignment.MiddleLeft
		Select Case CelAli
			Case DataGridViewContentAlignment.BottomCenter
				Data2Acad = CellAlignment.BottomCenter
			Case DataGridViewContentAlignment.BottomLeft
				Data2Acad = CellAlignment.BottomLeft
			Case DataGridViewContentAlignment.BottomRight
				Data2Acad = CellAlignment.BottomRight
			Case DataGridViewContentAlignment.MiddleCenter
				Data2Acad = CellAlignment.MiddleCenter
			Case DataGridViewContentAlignment.MiddleLeft
				Data2Acad = CellAlignment.MiddleLeft
			Case DataGridViewContentAlignment.MiddleRight
				Data2Acad = CellAlignment.MiddleRight
			Case DataGridViewContentAlignment.TopCenter
				Data2Acad = CellAlignment.TopCenter
			Case DataGridViewContentAlignment.TopLeft
				Data2Acad = CellAlignment.TopLeft
			Case DataGridViewContentAlignment.TopRight
				Data2Acad = CellAlignment.TopRight
		End Select
		Return Data2Acad
	End Function

	'	Description:	Loads a data grid from a database table
	'	Arguments:		WrkGrd		work grid
	'                   SrcDat      data table
	'	Returns:		Nothing
	Public Sub GridFromTable(ByRef TarGrd As DataGridView, SrcDat As DataTable)
		'
		TarGrd.SuspendLayout()
		Dim ColMod As DataGridViewAutoSizeColumnMode = TarGrd.AutoSizeColumnsMode
		TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnMode.None
		'
		'   Clear current values
		TarGrd.Rows.Clear()
		TarGrd.Columns.Clear()
		'
		'   Sets column headers
		For Each SrcCol As DataColumn In SrcDat.Columns
			TarGrd.Columns.Add(SrcCol.ColumnName, SrcCol.ColumnName)
		Next
		If SrcDat.Rows.Count > 0 Then
			TarGrd.Rows.Add(SrcDat.Rows.Count)
			'
			'   Sets row values
			For RowInd As Integer = 0 To SrcDat.Rows.Count - 1
				For ColInd As Integer = 0 To SrcDat.Columns.Count - 1
					' Unlike FillFromData, values keep their original types and Tag is left alone.
					TarGrd(ColInd, RowInd).Value = SrcDat.Rows(RowInd).Item(ColInd)
				Next
			Next
		End If
		'
		TarGrd.AutoSizeColumnsMode = ColMod
		TarGrd.ResumeLayout()
		Return
	End Sub

	'	Description:	Loads a generic table from XML file
	'	Arguments:		WrkGrd		work grid
	'	Returns:		Nothing
	Public Sub GridFromXML(ByVal WrkGrd As DataGridView, ByVal FilNam As String)
		WrkGrd.Columns.Clear()
		Using XmlRdr As XmlReader = XmlReader.Create(FilNam, New XmlReaderSettings())
			Using DtaSet As New DataSet()
				DtaSet.ReadXml(XmlRdr)
				' The grid is bound to the first table the XML produces, replacing any manual
				' rows.
				WrkGrd.DataSource = DtaSet.Tables(0)
				Return
			End Using
		End Using
	End Sub

	'	Description:	Saves contents of grid to CSV file
	'	Arguments:		WrkGrd		processing grid
	'	Returns:		Array as CSV formatted text file
	Public Function GridToCSV(WrkGrd As DataGridView) As String
		'
		Dim OutCur As String = ""
		Dim OutTxt As New StringBuilder()
		For ColInd As Integer = 0 To WrkGrd.Columns.Count - 1
			OutCur &= IIf(ColInd > 0, ",", "")
			OutCur &= WrkGrd.Columns(ColInd).HeaderText
		Next
		OutTxt.AppendLine(OutCur)
		' Rows.Count includes the placeholder, so with AllowUserToAddRows the last line holds only
		' commas.
		For RowInd As Integer = 0 To WrkGrd.Rows.Count - 1
			OutCur = ""
			For ColInd As Integer = 0 To WrkGrd.Columns.Count - 1
				OutCur &= IIf(ColInd > 0, ",", "")
				OutCur &= WrkGrd.Rows(RowInd).Cells(ColInd).Value
			Next
			OutTxt.AppendLine(OutCur)
		Next
		GridToCSV = OutTxt.ToString
		Return GridToCSV
	End Function

	'	Description:	Saves contents of data grid to HTML
	'	Arguments:		WrkGrd		work grid
	'                   FntNam      font name
	'                   FntSiz      font size
	'                   GrdLin      show grid lines
	'	Returns:		HTML table text
	Public Function GridToHtml(WrkGrd As DataGridView, Optional FntNam As String = "", Optional FntSiz As Integer = 0, Optional GrdLin As Object = Nothing) As String
		'
		'   Verify arguments
		If FntNam = "" Then FntNam = WrkGrd.DefaultCellStyle.Font.Name
		If FntSiz = 0 Then FntSiz = WrkGrd.DefaultCellStyle.Font.Size
		' A GrdLin of Nothing means borders follow the grid's cell border style.
		If GrdLin Is Nothing Then GrdLin = IIf(WrkGrd.CellBorderStyle = DataGridViewCellBorderStyle.None, False, True)
		'
		'   Construct the table
		Dim OutTxt As New StringBuilder()
		OutTxt.AppendLine("<table style='" & _
								"font-family: " & FntNam & "; " & _
								"font-size: " & FntSiz.ToString & "pt; " & _
								"border-collapse: collapse' " & _
								"border='" & IIf(GrdLin = True, "1", "0") & "' " & _
								"bordercolor='#000000' cellpadding='2'>")
		'
		'   Add column headers
		If WrkGrd.ColumnHeadersVisible Then
			OutTxt.AppendLine("<tr>")
			If WrkGrd.RowHeadersVisible Then
				OutTxt.AppendLine("<td>&nbsp;</td>")
			End If
			For ColInd As Integer = 0 To WrkGrd.ColumnCount - 1
				If WrkGrd.Columns(ColInd).Visible Then
					OutTxt.AppendLine("<td bgcolor='#E0E0E0' align='center' valign='middle'><b>&nbsp;" & WrkGrd.Columns(ColInd).HeaderText & "&nbsp;</b></td>")
				End If
			Next
			OutTxt.AppendLine("</tr>")
		End If

		' Only visible data rows are written; the placeholder is excluded through ActualRows.
		For RowInd As Integer = 0 To ActualRows(WrkGrd) - 1
			'
			'   ignore hidden rows
			If WrkGrd.Rows(RowInd).Visible Then
				OutTxt.AppendLine("<tr>")
				If WrkGrd.RowHeadersVisible Then
					Dim RowVal As String = WrkGrd.Rows(RowInd).HeaderCell.FormattedValue
					RowVal = IIf(RowVal.Length = 0, "&nbsp;", RowVal)
					OutTxt.AppendLine("<td align='right' valign='middle'>" & RowVal & "</td>")
				End If
				For ColInd As Integer = 0 To WrkGrd.ColumnCount - 1
					If WrkGrd.Columns(ColInd).Visible Then
						Dim GriAlg As String = ""
						Dim CelFnt As String = ""
						Dim CelBeg As String = ""
						Dim CelEnd As String = ""
						If WrkGrd.Columns(ColInd).CellType IsNot GetType(DataGridViewImageCell) Then
							'
							'   Insert font properties for the cell based on the DataGridView
							Dim FntClr As Color = WrkGrd(ColInd, RowInd).Style.ForeColor
							Dim FntNcl As String = ""
							Dim FntNcf As String = ""
							' Pure black is omitted so the page default colour applies.
							If FntClr.R <> 0 OrElse FntClr.G <> 0 OrElse FntClr.B <> 0 Then
								FntNcl = "color='#" & ToHexSix(FntClr) & "'"
							End If
							If WrkGrd.Columns(ColInd).DefaultCellStyle.Font IsNot Nothing Then
								If WrkGrd.Columns(ColInd).DefaultCellStyle.Font.Name <> FntNam Then FntNcf = "face='" & WrkGrd.Columns(ColInd).DefaultCellStyle.Font.Name & "'"
							End If
							If SupExtStrings.IsValid(FntNcl) AndAlso SupExtStrings.IsValid(FntNcf) Then
								CelBeg = "<font " & FntNcl & " " & FntNcf & ">"
								CelEnd = "</font>"
							ElseIf SupExtStrings.IsValid(FntNcl) AndAlso FntNcf.Length = 0 Then
								CelBeg = "<font " & FntNcl & ">"
								CelEnd = "</font>"
							ElseIf FntNcl.Length = 0 AndAlso SupExtStrings.IsValid(FntNcf) Then
								CelBeg = "<font " & FntNcf & ">"
								CelEnd = "</font>"
							End If
						End If
						Select Case WrkGrd.Columns(ColInd).DefaultCellStyle.Alignment
							Case DataGridViewContentAlignment.NotSet
								GriAlg = "align='left' valign='middle'"
							Case DataGridViewContentAlignment.BottomCenter
								GriAlg = "align='center' valign='bottom'"
							Case DataGridViewContentAlignment.BottomLeft
								GriAlg = "align='left' valign='bottom'"
							Case DataGridViewContentAlignment.BottomRight
								GriAlg = "align='right' valign='bottom'"
							Case DataGridViewContentAlignment.MiddleCenter
								GriAlg = "align='center' valign='middle'"
							Case DataGridViewContentAlignment.MiddleLeft
								GriAlg = "align='left' valign='middle'"
							Case DataGridViewContentAlignment.MiddleRight
								GriAlg = "align='right' valign='middle'"
							Case DataGridViewContentAlignment.TopCenter
								GriAlg = "align='center' valign='top'"
							Case DataGridViewContentAlignment.TopLeft
								GriAlg = "align='left' valign='top'"
							Case DataGridViewContentAlignment.TopRight
								GriAlg = "align='right' valign='top'"
						End Select
						Dim CelVal As String = ""
						If WrkGrd.Columns(ColInd).CellType Is GetType(DataGridViewCheckBoxCell) Then
							'
							'   Inserts a typical check value as corresponding utf-16 value
							CelVal = "<td " & GriAlg & ">" & CelBeg & IIf(WrkGrd(ColInd, RowInd).Value = True, "&#8730;", "&nbsp") & CelEnd & "</td>"
						ElseIf WrkGrd.Columns(ColInd).CellType Is GetType(DataGridViewImageCell) Then
							Dim BmSour As Bitmap = WrkGrd(ColInd, RowInd).Value
							'
							'   Make fully transparent black pixels transparent
							For PixRow As Integer = 0 To BmSour.Height - 1
								For PixCol As Integer = 0 To BmSour.Width - 1
									' Only pixels with all four channels zero are made
									' transparent, in the grid's bitmap itself.
									If BmSour.GetPixel(PixCol, PixRow) = Color.FromArgb(0, 0, 0, 0) Then BmSour.SetPixel(PixCol, PixRow, Color.Transparent)
								Next
							Next
							'
							'   Convert the bitmap to a base64 string
							CelVal = "<td " & GriAlg & "><img border='0' src='data:image/bmp;base64," & ToBase64(BmSour) & "'></td>"
						Else
							CelVal = "<td " & GriAlg & ">" & CelBeg & WrkGrd(ColInd, RowInd).FormattedValue.ToString.Trim & CelEnd & "</td>"
						End If
						OutTxt.AppendLine(CelVal)
					End If
				Next
				OutTxt.AppendLine("</tr>")
			End If
		Next
		OutTxt.AppendLine("</table>")
		GridToHtml = OutTxt.ToString
		Return GridToHtml
	End Function


	'	Description:	Saves contents of grid to XML file
	'	Arguments:		WrkGrd		processing grid
	'	Returns:		Array as XML formatted text file
	Public Function GridToXML(WrkGrd As DataGridView) As String
		'
		Dim ColNam As String = ""
		Dim OutTxt As New StringBuilder(10000)
		OutTxt.AppendLine("<?xml version='1.0'?>")
		OutTxt.AppendLine("<GridData>")
		' Every row is written, including any new-row placeholder.
		For RowInd As Integer = 0 To WrkGrd.Rows.Count - 1
			OutTxt.AppendLine("  <RowData>")
			For ColInd As Integer = 0 To WrkGrd.Columns.Count - 1
				' Column names become element names, so each must be a valid XML name.
				ColNam = WrkGrd.Columns(ColInd).Name
				OutTxt.AppendLine("    <" & ColNam & ">" & System.Security.SecurityElement.Escape(System.Convert.ToString(WrkGrd.Rows(RowInd).Cells(ColInd).FormattedValue)) & "</" & ColNam & ">")
			Next
			OutTxt.AppendLine("  </RowData>")
		Next
		OutTxt.AppendLine("</GridData>")
		GridToXML = OutTxt.ToString
		Return GridToXML
	End Function

End Module

' Helpers for WinForms DataGridView grids in a CAD add-in: counting real rows, cloning, editing
' rows and columns, clipboard copy, cut and paste, moving and sorting rows, and loading or saving
' grid contents. Grids are filled from '¦'-separated files, DataTables, dictionaries, an Excel
' selection, MText entities, CAD Table entities, CSV text or XML. They are written out to a
' browser page, the clipboard, Excel, Word, the command line, an MText, a new Table, or a CSV,
' HTML or XML file. ActualRows is the row bound that nearly every method relies on, and the grid's
' Tag carries a title string that the fill methods set and the export methods print. PromptOutput
' asks for a keyword, remembers it in the registry as the next default and dispatches to one
' SendTo method. Paste colours every cell it writes red, which RowHasRed later detects.
Imports System.IO
Imports System.ComponentModel
Imports System.Xml
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.EditorInput
Imports IntelliCAD.ApplicationServices

Public Module SupExtDataGrid

    ''' <summary>
    ''' Counts data rows only: when AllowUserToAddRows is on, the last row is the editing
    ''' placeholder and is left out, so a grid with RowCount 5 and the placeholder gives 4. Most
    ''' loops and guards in this module use this bound rather than RowCount.
    ''' </summary>
    Public Function ActualRows(ByVal WrkGrd As DataGridView) As Integer
        Return If(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount)
    End Function
    ''' <summary>
    ''' Returns a new grid that has no parent, with cloned columns and, for each data row, the cell
    ''' values and the fore and back colours; the Tag and other cell style settings are not copied.
    ''' </summary>
    Public Function Clone(ByVal OrgGrd As DataGridView) As DataGridView

        Dim ClnGrd As New DataGridView
        ClnGrd.AllowUserToAddRows = OrgGrd.AllowUserToAddRows
        For Each Col As DataGridViewColumn In OrgGrd.Columns
            ClnGrd.Columns.Add(CType(Col.Clone(), DataGridViewColumn))
        Next
        Dim RowCou As Integer = ActualRows(OrgGrd)
        ' Rows.Add(count) needs a count of at least one, so an empty source skips it; when the
        ' add-row placeholder is on, the added rows go in above it, which keeps indexes 0 to
        ' RowCou-1 lined up with the source.
        If RowCou > 0 Then ClnGrd.Rows.Add(RowCou)
        For R As Integer = 0 To RowCou - 1
            For C As Integer = 0 To OrgGrd.ColumnCount - 1
                ClnGrd(C, R).Value = OrgGrd(C, R).Value
                ClnGrd(C, R).Style.ForeColor = OrgGrd(C, R).Style.ForeColor
                ClnGrd(C, R).Style.BackColor = OrgGrd(C, R).Style.BackColor
            Next
        Next
        Return ClnGrd

    End Function
    Public Sub ColumnAdd(ByVal WrkGrd As DataGridView)

        ' The name comes from the next ordinal: with three columns the header becomes "C04" and
        ' the column name "_CC04"; the new column fills the spare width.
        Dim ColNam As String = "C" & Format(WrkGrd.ColumnCount + 1, "00")
        WrkGrd.Columns.Add("_C" & ColNam, ColNam)
        WrkGrd.Columns(WrkGrd.ColumnCount - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

    End Sub
    ''' <summary>
    ''' Adds a column whose name and header are both ColNam and returns its index. ColAli codes 4, 5
    ''' and 6 give middle left, centre and right; any other value leaves the default alignment. The
    ''' format string is applied only when SupExtStrings.IsValid accepts it.
    ''' </summary>
    Public Function ColumnAdd(ByVal WrkGrd As DataGridView, ByVal ColNam As String, ByVal ColTyp As Type,
                               ByVal ColAli As Integer, Optional ByVal ColFmt As String = "") As Integer

        Dim ColInd As Integer = WrkGrd.Columns.Add(ColNam, ColNam)
        With WrkGrd.Columns(ColInd)
            .ValueType = ColTyp
            Select Case ColAli
                Case 4 : .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                Case 5 : .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case 6 : .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End Select
            If SupExtStrings.IsValid(ColFmt) Then .DefaultCellStyle.Format = ColFmt
        End With
        Return ColInd

    End Function
    Public Sub ColumnDelete(ByVal WrkGrd As DataGridView)

        ' Removes the column holding the current cell, so CurrentCell must be set whenever the
        ' grid has columns.
        If WrkGrd.ColumnCount > 0 Then WrkGrd.Columns.RemoveAt(WrkGrd.CurrentCell.ColumnIndex)

    End Sub
    ''' <summary>
    ''' Inserts a blank text column to the left of the current cell's column, leaving the header
    ''' empty; the column name comes from SupExtDateTime.DateTimeKey.
    ''' </summary>
    Public Sub ColumnInsert(ByVal WrkGrd As DataGridView)

        If WrkGrd.ColumnCount > 0 Then
            Dim NewCol As DataGridViewColumn = New DataGridViewTextBoxColumn
            NewCol.Name = SupExtDateTime.DateTimeKey(Nothing)
            WrkGrd.Columns.Insert(WrkGrd.CurrentCell.ColumnIndex, NewCol)
        End If

    End Sub
    ''' <summary>
    ''' Copies the whole grid rather than the selection: row headers are hidden so they stay out of
    ''' the text, header text is forced in, and multi-select is enabled so SelectAll covers every
    ''' cell. The three settings are then restored. The selection made by SelectAll is left in
    ''' place, and only the current cell is cleared.
    ''' </summary>
    Public Sub Copy(ByRef WrkGrd As DataGridView)

        If ActualRows(WrkGrd) > 0 Then

            Dim MltSel As Boolean = WrkGrd.MultiSelect
            Dim HdrVis As Boolean = WrkGrd.RowHeadersVisible
            Dim ClbCpy As DataGridViewClipboardCopyMode = WrkGrd.ClipboardCopyMode

            WrkGrd.RowHeadersVisible = False
            WrkGrd.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            WrkGrd.MultiSelect = True
            WrkGrd.SelectAll()
            Clipboard.Clear()
            Clipboard.SetDataObject(WrkGrd.GetClipboardContent())

            WrkGrd.ClipboardCopyMode = ClbCpy
            WrkGrd.RowHeadersVisible = HdrVis
            WrkGrd.MultiSelect = MltSel
            WrkGrd.CurrentCell = Nothing

        End If

    End Sub
    ''' <summary>
    ''' Copies only the cells the user has selected, then sets each selected cell to an empty
    ''' string; the True argument keeps the data on the clipboard after the program exits.
    ''' </summary>
    Public Sub Cut(ByRef WrkGrd As DataGridView)

        If ActualRows(WrkGrd) > 0 Then
            Clipboard.Clear()
            Clipboard.SetDataObject(WrkGrd.GetClipboardContent, True)
            For Each Cel As DataGridViewCell In WrkGrd.SelectedCells
                Cel.Value = ""
            Next
        End If

    End Sub
    ''' <summary>
    ''' Reads the format FileSave writes: line one holds the row count, line two the column names
    ''' separated by '¦', and each further line one row of '¦'-separated values. Columns are not
    ''' created here, so the grid must already have columns with those names. With no FilNam, an
    ''' open dialog is shown first, and cancelling it leaves the grid untouched.
    ''' </summary>
    Public Sub FileLoad(ByVal WrkGrd As DataGridView, ByVal FltStr As String, Optional ByVal FilNam As String = "")

        ' retrieve data from a file

        If FilNam.Length = 0 Then
            ' Pulls the wildcard from the last parenthesis of the filter label. For "Data Files
            ' (*.dat)" the 1-based "(" position 12, used as a 0-based start, lands just after it,
            ' and the ")" at 18 gives length 18-12-1 = 5, so GetTyp is "*.dat" and the filter
            ' becomes "Data Files (*.dat)|*.dat".
            Dim IniDot As Integer = InStrRev(FltStr, "(")
            Dim EndDot As Integer = InStr(IniDot, FltStr, ")")
            Dim GetTyp As String = FltStr.Substring(IniDot, EndDot - IniDot - 1)
            Dim OpnDlg As New OpenFileDialog
            With OpnDlg
                .Filter = FltStr & "|" & GetTyp
                .Title = "Load Data File"
                If .ShowDialog <> DialogResult.OK Then Exit Sub
                FilNam = OpnDlg.FileName
            End With
        End If

        If SupExtStrings.IsValid(FilNam) Then
            If File.Exists(FilNam) Then
                Using SR As New StreamReader(FilNam, System.Text.Encoding.Default)
                    ' Existing rows are cleared and exactly RowCou blank rows are added before any
                    ' value is written; a first line that is not a number makes CInt throw.
                    Dim RowCou As Integer = CInt(SR.ReadLine)
                    WrkGrd.Rows.Clear()
                    If RowCou > 0 Then WrkGrd.Rows.Add(RowCou)
                    Dim Columns() As String = SR.ReadLine.Split("¦"c)
                    For RowNum As Integer = 0 To RowCou - 1
                        Dim ColValue() As String = SR.ReadLine.Split("¦"c)
                        For ItemIdx As Integer = 0 To ColValue.Length - 1
                            If SupExtStrings.IsValid(ColValue(ItemIdx)) Then
                                Dim SrcCelVal As String = ColValue(ItemIdx)
                                ' Fields are typed on load: "12" becomes a Long, "3.5" a Double,
                                ' and "abc" stays a string. Empty fields are skipped, so those
                                ' cells stay blank. Each value is placed in the column named by
                                ' the same position in the header line.
                                If IsNumeric(SrcCelVal) Then
                                    If Not SrcCelVal.Contains(".") Then
                                        WrkGrd(Columns(ItemIdx), RowNum).Value = CLng(SrcCelVal)
                                    Else
                                        WrkGrd(Columns(ItemIdx), RowNum).Value = CDbl(SrcCelVal)
                                    End If
                                Else
                                    WrkGrd(Columns(ItemIdx), RowNum).Value = SrcCelVal
                                End If
                            End If
                        Next
                    Next
                    SR.Close()
                End Using
            End If
        End If

    End Sub
    ''' <summary>
    ''' Writes the layout FileLoad reads back: the data row count, the column names (not header
    ''' text) joined by '¦', then one '¦'-joined line per data row. OverwritePrompt is off and the
    ''' writer is opened without append, so an existing file is replaced without asking.
    ''' </summary>
    Public Sub FileSave(ByVal WrkGrd As DataGridView, ByVal FltStr As String)

        ' stores data to a file

        Dim IniDot As Integer = InStrRev(FltStr, "(")
        Dim EndDot As Integer = InStr(IniDot, FltStr, ")")
        Dim GetTyp As String = FltStr.Substring(IniDot, EndDot - IniDot - 1)

        Dim SavDlg As New SaveFileDialog
        With SavDlg
            .Filter = FltStr & "|" & GetTyp
            .Title = "Create Data File"
            .OverwritePrompt = False
            If .ShowDialog <> DialogResult.OK Then Exit Sub
        End With

        ' Same rule as ActualRows, so the count on the first line matches the number of row lines
        ' written after it.
        Dim ActRows As Integer = If(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount)
        Using SW As New StreamWriter(SavDlg.FileName, False, System.Text.Encoding.Default)

            Dim Headers As String = ""
            SW.WriteLine(ActRows.ToString)
            For Coln As Integer = 0 To WrkGrd.ColumnCount - 1
                ' The separator goes in only once Headers holds text, so a grid with columns "A"
                ' and "B" gives "A¦B".
                Headers &= If(SupExtStrings.IsValid(Headers), "¦", "") & WrkGrd.Columns(Coln).Name
            Next
            SW.WriteLine(Headers)

            For Rown As Integer = 0 To ActRows - 1
                Dim RowDat As String = ""
                For Coln As Integer = 0 To WrkGrd.ColumnCount - 1
                    ' Concatenating a cell whose Value is Nothing adds nothing, so empty cells
                    ' become empty fields between separators.
                    RowDat &= If(Coln > 0, "¦", "") & WrkGrd(Coln, Rown).Value
                Next
                SW.WriteLine(RowDat)
            Next

            SW.Close()

        End Using

    End Sub
    ''' <summary>
    ''' Rebuilds the grid's columns and rows from a DataTable, storing each value as trimmed text; a
    ''' DBNull value becomes an empty string through ToString. The table name goes into Tag, where
    ''' the export methods pick it up as a title.
    ''' </summary>
    Public Sub FillFromData(ByRef TarGrd As DataGridView, ByVal SrcDat As DataTable)

        TarGrd.SuspendLayout()
        TarGrd.Tag = SrcDat.TableName
        Dim OldAut As DataGridViewAutoSizeColumnMode = TarGrd.AutoSizeColumnsMode
        ' Auto-sizing is switched off while rows are added so columns are not re-measured on every
        ' cell write, and the old mode is put back at the end.
        TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnMode.None
        TarGrd.Rows.Clear()
        TarGrd.Columns.Clear()
        For Each DatCol As DataColumn In SrcDat.Columns
            TarGrd.Columns.Add(DatCol.ColumnName, DatCol.ColumnName)
        Next
        If SrcDat.Rows.Count > 0 Then
            TarGrd.Rows.Add(SrcDat.Rows.Count)
            For Rown As Integer = 0 To SrcDat.Rows.Count - 1
                For Coln As Integer = 0 To SrcDat.Columns.Count - 1
                    TarGrd(Coln, Rown).Value = SrcDat.Rows(Rown).Item(Coln).ToString.Trim
                Next
            Next
        End If
        TarGrd.AutoSizeColumnsMode = OldAut
        TarGrd.ResumeLayout()

    End Sub
    ''' <summary>
    ''' Shows the dictionary as a two-column Field/Value list, one row per entry in the dictionary's
    ''' enumeration order. The add-row placeholder and row headers are turned off and stay off
    ''' afterwards. Tag is emptied so exports print no title.
    ''' </summary>
    Public Sub FillFromDictionary(ByRef TarGrd As DataGridView, ByVal SrcDic As Dictionary(Of String, String))

        TarGrd.SuspendLayout()
        TarGrd.Tag = ""
        TarGrd.Rows.Clear()
        TarGrd.Columns.Clear()
        TarGrd.AllowUserToAddRows = False
        TarGrd.RowHeadersVisible = False
        TarGrd.Columns.Add("COL001", "Field")
        TarGrd.Columns.Add("COL002", "Value")
        Dim OldAut As DataGridViewAutoSizeColumnMode = TarGrd.AutoSizeColumnsMode
        TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnMode.None
        For Each Kvp As KeyValuePair(Of String, String) In SrcDic
            TarGrd.Rows.Add(Kvp.Key, Kvp.Value)
        Next
        TarGrd.AutoSizeColumnsMode = OldAut
        ' Columns are fitted once after all rows are in, since auto-sizing was off while they were
        ' added.
        TarGrd.AutoResizeColumns()
        TarGrd.ResumeLayout()

    End Sub
    ''' <summary>
    ''' Has the Excel instance that is already running copy its current selection to the clipboard,
    ''' then pastes that text at the grid's current cell through Paste. Any failure, such as Excel
    ''' not running, is swallowed and leaves the grid unchanged.
    ''' </summary>
    Public Sub FillFromExcel(ByRef TarGrd As DataGridView)

        Try
            GetObject(, "Excel.Application").Selection.Copy()
            Paste(TarGrd)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Lays out loose MText entities as a grid. Each entity's Y, rounded to one decimal, picks its
    ''' row, so Y 10.04 and 9.96 both fall on row 10.0. Rows run from top to bottom (highest Y
    ''' first), and within a row the cells are ordered by X. The column count is the largest number
    ''' of entities found on any one row.
    ''' </summary>
    Public Sub FillFromMtext(ByRef TarGrd As DataGridView, ByVal MtxLst As List(Of MText), ByVal HasHdr As Boolean)

        ' builds the data grid from a list of MText
        TarGrd.Tag = IIf(TarGrd.Tag Is Nothing, "", TarGrd.Tag)

        Dim RowLst As New List(Of Double)
        For Each Mtx As MText In MtxLst
            Dim LocY As Double = Math.Round(Mtx.Location.Y, 1)
            If Not RowLst.Contains(LocY) Then RowLst.Add(LocY)
        Next
        ' Sort then Reverse gives descending Y, so the topmost text line becomes grid row 0.
        RowLst.Sort()
        RowLst.Reverse()

        Dim ColCou As Integer = 0
        For Each RowSel As Double In RowLst
            Dim ColNum As Integer = 0
            For Each Mtx As MText In MtxLst
                If Math.Round(Mtx.Location.Y, 1).Equals(RowSel) Then ColNum += 1
            Next
            ColCou = Math.Max(ColCou, ColNum)
        Next

        TarGrd.SuspendLayout()
        Dim GrdAut As DataGridViewAutoSizeColumnMode = TarGrd.AutoSizeColumnsMode
        TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnMode.None
        TarGrd.Rows.Clear()
        TarGrd.Columns.Clear()
        ' Columns are named COL001, COL002 and so on, and the name doubles as the initial header
        ' text.
        For ColNum As Integer = 1 To ColCou
            Dim ColNam As String = "COL" & ColNum.ToString("000")
            TarGrd.Columns.Add(ColNam, ColNam)
        Next

        For Each RowSel As Double In RowLst

            Dim ColDat As New SortedDictionary(Of Double, String)
            For Each Mtx As MText In MtxLst
                If Math.Round(Mtx.Location.Y, 1) = RowSel Then
                    ' The SortedDictionary orders a row's texts by exact X; two entities on the
                    ' same rounded row with the same X make Add throw.
                    ColDat.Add(Mtx.Location.X, Mtx.Text)
                End If
            Next
            If ColDat.Count > 0 Then
                ' When HasHdr is set, the first row that has text fills the column headers instead
                ' of becoming a data row, and clearing HasHdr makes every later row data. A row
                ' with fewer entities than ColCou leaves its trailing cells empty.
                If HasHdr And ActualRows(TarGrd) = 0 Then
                    Dim ColCnt As Integer = 0
                    For Each Cel As KeyValuePair(Of Double, String) In ColDat
                        TarGrd.Columns(ColCnt).HeaderText = Cel.Value
                        ColCnt += 1
                    Next
                    HasHdr = False
                Else
                    Dim RowNew As Integer = TarGrd.Rows.Add()
                    Dim ColCnt As Integer = 0
                    For Each Cel As KeyValuePair(Of Double, String) In ColDat
                        TarGrd(ColCnt, RowNew).Value = Cel.Value
                        ColCnt += 1
                    Next
                End If
            End If

        Next
        TarGrd.AutoSizeColumnsMode = GrdAut
        TarGrd.ResumeLayout()

    End Sub
    ''' <summary>
    ''' Copies a CAD Table entity into the grid as plain text (MText formatting stripped). HedOff
    ''' counts the leading table rows taken up by the title and the header. The title text goes into
    ''' Tag. Header text becomes the column headers; when the style suppresses the header, columns
    ''' are given generic names instead.
    ''' </summary>
    Public Sub FillFromTable(ByRef TarGrd As DataGridView, ByVal SrcTbl As Table)

        ' builds the Data Grid from a table
        Dim DxfTab As TableStyle = SrcTbl.TableStyle.GetObject(OpenMode.ForRead)

        ' if the row or column count has changed the autosize options cause problem for a prportional font

        Dim GrdAut As DataGridViewAutoSizeColumnMode = TarGrd.AutoSizeColumnsMode
        TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnMode.None

        Dim RowCou As Integer = SrcTbl.Rows.Count
        Dim ColCou As Integer = SrcTbl.Columns.Count
        Dim HedOff As Integer = 0
        TarGrd.Tag = ""

        TarGrd.SuspendLayout()
        TarGrd.Rows.Clear()
        TarGrd.Columns.Clear()

        If Not DxfTab.IsTitleSuppressed Then
            TarGrd.Tag = SrcTbl.Cells(0, 0).GetTextString(FormatOption.IgnoreMtextFormat)
            HedOff = 1
        End If
        If Not DxfTab.IsHeaderSuppressed Then
            For Coln As Integer = 0 To ColCou - 1
                Dim ColNam As String = SrcTbl.Cells(HedOff, Coln).GetTextString(FormatOption.IgnoreMtextFormat)
                ' The chained ReplaceAll calls run CR and LF through '|' and back to LF, so each
                ' line break in a header cell reaches the grid header as a LF.
                ColNam = SupExtStrings.ReplaceAll(SupExtStrings.ReplaceAll(ColNam, vbLf, "|"), vbCr, "|")
                ColNam = SupExtStrings.ReplaceAll(SupExtStrings.ReplaceAll(ColNam, "||", "|"), "|", vbLf)
                TarGrd.Columns.Add("COL" & Coln.ToString("000"), ColNam)
            Next
            HedOff += 1
        Else
            ' With no header row, columns are named "_C00", "_C01" and so on, with headers "C00",
            ' "C01"; the numbering starts at zero here, unlike ColumnAdd.
            For Coln As Integer = 0 To ColCou - 1
                TarGrd.Columns.Add("_C" & Format(Coln, "00"), "C" & Format(Coln, "00"))
            Next
        End If

        ' Table row r goes to grid row r - HedOff: a 10-row table with title and header shown
        ' gives HedOff 2 and 8 grid rows, with table row 2 landing in grid row 0. Rows.Add needs a
        ' count of at least one, so the table must hold at least one row beyond its title and
        ' header.
        TarGrd.Rows.Add(RowCou - HedOff)
        For Rown As Integer = HedOff To RowCou - 1
            For Coln As Integer = 0 To ColCou - 1
                TarGrd(Coln, Rown - HedOff).Value = SrcTbl.Cells(Rown, Coln).GetTextString(FormatOption.IgnoreMtextFormat)
                ' A cell with no text that holds a block gets the block's preview icon as its
                ' value, when the block record has one.
                If SupExtStrings.IsInvalid(TarGrd(Coln, Rown - HedOff).Value.ToString) Then
                    If SrcTbl.Cells(Rown, Coln).BlockTableRecordId.IsValid Then
                        Dim BlkTblRec As BlockTableRecord = SrcTbl.Cells(Rown, Coln).BlockTableRecordId.GetObject(OpenMode.ForRead)
                        If BlkTblRec.HasPreviewIcon Then TarGrd(Coln, Rown - HedOff).Value = BlkTblRec.PreviewIcon
                    End If
                End If
                ' Each of the nine table alignments is copied to the matching grid alignment;
                ' anything else leaves the cell style alignment unset.
                Dim CelAli As CellAlignment? = SrcTbl.Cells(Rown, Coln).Alignment
                Select Case CelAli
                    Case CellAlignment.MiddleCenter : TarGrd(Coln, Rown - HedOff).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case CellAlignment.MiddleLeft : TarGrd(Coln, Rown - HedOff).Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                    Case CellAlignment.MiddleRight : TarGrd(Coln, Rown - HedOff).Style.Alignment = DataGridViewContentAlignment.MiddleRight
                    Case CellAlignment.BottomCenter : TarGrd(Coln, Rown - HedOff).Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    Case CellAlignment.BottomLeft : TarGrd(Coln, Rown - HedOff).Style.Alignment = DataGridViewContentAlignment.BottomLeft
                    Case CellAlignment.BottomRight : TarGrd(Coln, Rown - HedOff).Style.Alignment = DataGridViewContentAlignment.BottomRight
                    Case CellAlignment.TopCenter : TarGrd(Coln, Rown - HedOff).Style.Alignment = DataGridViewContentAlignment.TopCenter
                    Case CellAlignment.TopLeft : TarGrd(Coln, Rown - HedOff).Style.Alignment = DataGridViewContentAlignment.TopLeft
                    Case CellAlignment.TopRight : TarGrd(Coln, Rown - HedOff).Style.Alignment = DataGridViewContentAlignment.TopRight
                End Select
            Next
        Next

        ' Layout resumes before the saved auto-size mode is restored, and then columns are fitted
        ' to the new content.
        TarGrd.ResumeLayout()
        TarGrd.AutoSizeColumnsMode = GrdAut
        TarGrd.AutoResizeColumns()

    End Sub
    ''' <summary>
    ''' Moves rows down one place. With no whole rows selected, the current cell's row moves and the
    ''' current cell follows it. With rows selected, each data row in the selection (the placeholder
    ''' excluded) moves, and the whole move is skipped when the lowest one is already the last data
    ''' row.
    ''' </summary>
    Public Sub MoveRowsDown(ByRef WrkGrd As DataGridView)

        If WrkGrd.CurrentCell IsNot Nothing Then
            If WrkGrd.SelectedRows.Count = 0 Then
                If WrkGrd.CurrentCell.RowIndex < ActualRows(WrkGrd) - 1 Then
                    Dim CelInd As Integer = WrkGrd.CurrentCell.RowIndex
                    Dim Gr0 As DataGridViewRow = WrkGrd.Rows(CelInd)
                    WrkGrd.Rows.Remove(Gr0)
                    WrkGrd.Rows.Insert(CelInd + 1, Gr0)
                    WrkGrd.CurrentCell = WrkGrd(WrkGrd.CurrentCell.ColumnIndex, WrkGrd.CurrentCell.RowIndex + 1)
                End If
            Else
                Dim ActRow As Integer = IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount)
                Dim RowLst As New List(Of Integer)
                Dim NewLst As New List(Of Integer)
                For Each Row As DataGridViewRow In WrkGrd.SelectedRows
                    If Row.Index < ActRow Then RowLst.Add(Row.Index)
                Next
                If RowLst.Count > 0 Then
                    ' Rows are processed from the bottom up so each row drops into a slot already
                    ' vacated. For rows 2 and 3 of 6 data rows, row 3 goes to 4 first and then row
                    ' 2 goes to 3; the selection is rebuilt on rows 4 and 3, and the current cell
                    ' goes to column 0 of row 4.
                    RowLst.Sort()
                    RowLst.Reverse()
                    If RowLst(0) < ActRow - 1 Then
                        For Each RowNum As Integer In RowLst
                            Dim Row As DataGridViewRow = WrkGrd.Rows(RowNum)
                            WrkGrd.Rows.Remove(WrkGrd.Rows(RowNum))
                            WrkGrd.Rows.Insert(RowNum + 1, Row)
                            NewLst.Add(Row.Index)
                        Next
                        WrkGrd.CurrentCell = Nothing
                        For Each RowNum As Integer In NewLst
                            WrkGrd.Rows(RowNum).Selected = True
                        Next
                        WrkGrd.CurrentCell = WrkGrd(0, NewLst(0))
                    End If
                    ' Scrolls one row when the lowest moved row goes past the last displayed row:
                    ' with the first displayed row 0 and 10 rows shown, moving to row 10 exceeds 9
                    ' and triggers the scroll.
                    If RowLst(0) + 1 > WrkGrd.FirstDisplayedScrollingRowIndex + WrkGrd.DisplayedRowCount(False) - 1 Then
                        WrkGrd.FirstDisplayedScrollingRowIndex += 1
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Moves only SelectedRows(0) to just above the add-row placeholder, or to the end when there
    ''' is no placeholder; at least one whole row must be selected, or SelectedRows(0) throws.
    ''' </summary>
    Public Sub MoveRowsToBottom(ByRef WrkGrd As DataGridView)

        If WrkGrd.CurrentCell IsNot Nothing Then
            If WrkGrd.SelectedRows(0).Index < WrkGrd.RowCount - 1 Then
                Dim OldInd As Integer = WrkGrd.SelectedRows(0).Index
                Dim DatGrw As DataGridViewRow = WrkGrd.SelectedRows(0)
                WrkGrd.Rows.Remove(DatGrw)
                ' SupGenSystem.DoEvents runs between the remove and the insert, and again before
                ' the row is reselected.
                SupGenSystem.DoEvents()
                WrkGrd.Rows.Insert(ActualRows(WrkGrd), DatGrw)
                SupGenSystem.DoEvents()
                WrkGrd.Rows(ActualRows(WrkGrd) - 1).Selected = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Moves only SelectedRows(0) to index 0 and reselects it there; as in MoveRowsToBottom, a
    ''' whole row must be selected.
    ''' </summary>
    Public Sub MoveRowsToTop(ByRef WrkGrd As DataGridView)

        If WrkGrd.CurrentCell IsNot Nothing Then
            If WrkGrd.SelectedRows(0).Index > 0 Then
                Dim OldInd As Integer = WrkGrd.SelectedRows(0).Index
                Dim DatGrw As DataGridViewRow = WrkGrd.SelectedRows(0)
                WrkGrd.Rows.Remove(DatGrw)
                WrkGrd.Rows.Insert(0, DatGrw)
                WrkGrd.Rows(0).Selected = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Same two modes as MoveRowsDown but upward; when rows are selected, nothing moves if row 0 is
    ''' among them.
    ''' </summary>
    Public Sub MoveRowsUp(ByRef WrkGrd As DataGridView)

        ' moves selected rows up and scroll if rows are hidden

        If WrkGrd.CurrentCell IsNot Nothing Then
            If WrkGrd.SelectedRows.Count = 0 Then
                If WrkGrd.CurrentCell.RowIndex > 0 Then
                    Dim CelInd As Integer = WrkGrd.CurrentCell.RowIndex
                    Dim Gr0 As DataGridViewRow = WrkGrd.Rows(CelInd)
                    WrkGrd.Rows.Remove(Gr0)
                    WrkGrd.Rows.Insert(CelInd - 1, Gr0)
                    WrkGrd.CurrentCell = WrkGrd(WrkGrd.CurrentCell.ColumnIndex, WrkGrd.CurrentCell.RowIndex - 2)
                End If
            Else
                Dim RowLst As New List(Of Integer)
                Dim NewLst As New List(Of Integer)
                For Each Row As DataGridViewRow In WrkGrd.SelectedRows
                    ' Rows reporting index -1 are not added to the list of rows to move.
                    If Row.Index > -1 Then RowLst.Add(Row.Index)
                Next
                If RowLst.Count > 0 Then
                    ' Ascending order makes each row rise into the slot the previous one just
                    ' left: for rows 3 and 4, row 3 goes to 2 and then row 4 goes to 3, keeping
                    ' the block together.
                    RowLst.Sort()
                    If RowLst(0) > 0 Then
                        For Each RowNum As Integer In RowLst
                            Dim Row As DataGridViewRow = WrkGrd.Rows(RowNum)
                            WrkGrd.Rows.Remove(WrkGrd.Rows(RowNum))
                            WrkGrd.Rows.Insert(RowNum - 1, Row)
                            NewLst.Add(Row.Index)
                        Next
                        WrkGrd.CurrentCell = Nothing
                        For Each RowNum As Integer In NewLst
                            WrkGrd.Rows(RowNum).Selected = True
                        Next
                        WrkGrd.CurrentCell = WrkGrd(0, NewLst(0))
                    End If
                    ' Scrolls up one row when the top moved row passes above the first displayed
                    ' row, but only when the view is not already at the top.
                    If RowLst(0) - 1 < WrkGrd.FirstDisplayedScrollingRowIndex And WrkGrd.FirstDisplayedScrollingRowIndex > 0 Then
                        WrkGrd.FirstDisplayedScrollingRowIndex -= 1
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Pastes clipboard text in tab-separated form at the current cell, growing the grid only by
    ''' what does not fit, and returns the number of cells written. Note the names: AllCol holds the
    ''' text lines, which become grid rows, and RowCol holds one line's tab fields, which become
    ''' columns. Every pasted cell is coloured red for RowHasRed.
    ''' </summary>
    Public Function Paste(ByRef WrkGrd As DataGridView) As Integer

        ' pastes the contents of the clipboard

        Dim PstCou As Integer = 0
        If My.Computer.Clipboard.ContainsText Then
            If WrkGrd.CurrentCell Is Nothing And WrkGrd.RowCount > 0 Then WrkGrd.CurrentCell = WrkGrd.Rows(0).Cells(0)

            ' get Cliboard into data grid
            Dim ColNum As Integer = 0
            Dim ClbDat As String = My.Computer.Clipboard.GetText
            ' A trailing CRLF is dropped so it does not yield an empty last line; splitting on CR
            ' alone leaves a LF at the start of each later line, which is stripped when the fields
            ' are written.
            If ClbDat.EndsWith(vbNewLine) Then ClbDat = ClbDat.Substring(0, ClbDat.Length - 2)
            Dim AllCol() As String = ClbDat.Split(CChar(vbCr))
            Dim ColCou As Integer = AllCol.Length

            ' find max column count from clipboard
            For Coln As Integer = 0 To ColCou - 1
                Dim RowCol() As String = AllCol(Coln).Split(CChar(vbTab))
                ColNum = Math.Max(ColNum, RowCol.Length)
            Next

            ' append the row and columns -- as needed to hold the data

            Dim RowCou As Integer
            Dim RowOfs As Integer = 0
            If WrkGrd.RowCount > 0 Then
                RowOfs = WrkGrd.CurrentCell.RowIndex
                ' New rows needed = lines - rows from the current row down. Pasting 3 lines at row
                ' 5 of a grid with RowCount 6 gives 3 - 1 = 2 new rows.
                RowCou = ColCou - (WrkGrd.RowCount - WrkGrd.CurrentCell.RowIndex)
            Else
                RowCou = ColCou
            End If

            Dim ColOfs As Integer = 0
            If WrkGrd.ColumnCount > 0 Then
                ' New columns needed, worked the same way: 4 fields per line pasted at column 1 of
                ' a 2-column grid gives 4 - (2 - 1) = 3 new columns, with blank headers and names
                ' from DateTimeKey.
                ColNum = ColNum - (WrkGrd.ColumnCount - WrkGrd.CurrentCell.ColumnIndex)
                ColOfs = WrkGrd.CurrentCell.ColumnIndex
            Else
                ColNum = ColNum
            End If

            ' EndEdit commits any open cell edit first so it cannot overwrite a pasted value.
            WrkGrd.EndEdit()
            WrkGrd.SuspendLayout()

            If ColNum > 0 Then
                For Colx As Integer = 1 To ColNum
                    WrkGrd.Columns.Add(SupExtDateTime.DateTimeKey(Nothing), "")
                Next
            End If
            If RowCou > 0 Then
                WrkGrd.Rows.Add(RowCou)
                ' RowCou was worked out with RowCount, which counts the placeholder as a fillable
                ' row, so one more blank row is added when the placeholder is on.
                If WrkGrd.AllowUserToAddRows Then WrkGrd.Rows.Add()
            End If

            For Coln As Integer = 0 To ColCou - 1
                Dim RowCol() As String = AllCol(Coln).Split(CChar(vbTab))
                For Rown As Integer = 0 To RowCol.Length - 1
                    If RowCol(Rown).StartsWith(vbLf) Then RowCol(Rown) = RowCol(Rown).Substring(1)
                    ' A field wrapped in double quotes loses the outer pair: "\"a b\"" becomes "a
                    ' b"; any quotes inside are kept.
                    If RowCol(Rown).StartsWith(Chr(34)) And RowCol(Rown).EndsWith(Chr(34)) Then RowCol(Rown) = RowCol(Rown).Substring(1, RowCol(Rown).Length - 2)
                    WrkGrd(ColOfs + Rown, RowOfs + Coln).Value = RowCol(Rown)
                    WrkGrd(ColOfs + Rown, RowOfs + Coln).Style.ForeColor = Color.Red
                    PstCou += 1
                Next
            Next

            WrkGrd.ResumeLayout()
            WrkGrd.Refresh()

        End If
        Return PstCou

    End Function
    ''' <summary>
    ''' Asks on the command line where to send the grid. The default keyword is read from the
    ''' registry value TblOut, falling back to "List". Whatever keyword is chosen, "None" included,
    ''' is written back so it becomes the next default. "None" matches no case, so nothing is sent.
    ''' Excel and Word are called in their cell-by-cell mode.
    ''' </summary>
    Public Sub PromptOutput(ByVal PrcGrd As DataGridView)

        Dim OutOpt As New PromptKeywordOptions(vbCrLf & "DS> Output")
        OutOpt.Keywords.Add("Browser")
        OutOpt.Keywords.Add("Copy")
        OutOpt.Keywords.Add("Excel")
        OutOpt.Keywords.Add("List")
        OutOpt.Keywords.Add("Mtext")
        OutOpt.Keywords.Add("Save")
        OutOpt.Keywords.Add("Table")
        OutOpt.Keywords.Add("Word")
        OutOpt.Keywords.Add("None")
        OutOpt.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "TblOut", "List"))
        OutOpt.AllowNone = True

        ' Any status other than OK or Keyword, such as a cancel, leaves both the registry and the
        ' outputs untouched.
        Dim OutRes As PromptResult = SupExtEditor.ActEdt().GetKeywords(OutOpt)
        If OutRes.Status = PromptStatus.OK Or OutRes.Status = PromptStatus.Keyword Then
            SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "TblOut", OutRes.StringResult)
            Select Case OutRes.StringResult.ToUpper
                Case "BROWSER" : SendToBrowser(PrcGrd)
                Case "COPY" : SendToClipboard(PrcGrd)
                Case "EXCEL" : SendToExcel(PrcGrd, True)
                Case "LIST" : SendToList(PrcGrd)
                Case "MTEXT" : SendToMtext(PrcGrd)
                Case "SAVE" : SendToFile(PrcGrd)
                Case "TABLE" : SendToTable(PrcGrd)
                Case "WORD" : SendToWord(PrcGrd, True)
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Reverses the row order: a temporary column gets zero-padded indexes (row 7 becomes
    ''' "00000007") so that text order equals numeric order, a descending sort on it flips the rows,
    ''' and then the column, which is the last one, is removed.
    ''' </summary>
    Public Sub Reverse(ByRef WrkGrd As DataGridView)

        WrkGrd.Columns.Add("_TEMPSORT", "")
        For I As Integer = 0 To WrkGrd.RowCount - 1
            WrkGrd("_TEMPSORT", I).Value = Format(I, "00000000")
        Next
        WrkGrd.Sort(WrkGrd.Columns("_TEMPSORT"), ListSortDirection.Descending)
        WrkGrd.Columns.RemoveAt(WrkGrd.ColumnCount - 1)

    End Sub
    ''' <summary>
    ''' Appends a blank row, scrolls to the bottom, and opens the current cell for editing without
    ''' selecting its text.
    ''' </summary>
    Public Sub RowAdd(ByRef WrkGrd As DataGridView)

        WrkGrd.Rows.Add()
        WrkGrd.FirstDisplayedScrollingRowIndex = WrkGrd.RowCount - 1
        WrkGrd.BeginEdit(False)

    End Sub
    ''' <summary>
    ''' When the selected rows equal the total row count, every row is cleared; with no rows
    ''' selected, the current cell's row is removed, so CurrentCell must be set; otherwise each
    ''' selected row is removed in turn.
    ''' </summary>
    Public Sub RowDelete(ByRef WrkGrd As DataGridView)

        ' If no rows are selected then the current cell row is deleted otherwise all selected rows are deleted

        If ActualRows(WrkGrd) > 0 Then
            If WrkGrd.SelectedRows.Count = WrkGrd.Rows.Count Then
                WrkGrd.Rows.Clear()
            ElseIf WrkGrd.SelectedRows.Count = 0 Then
                WrkGrd.Rows.RemoveAt(WrkGrd.CurrentCell.RowIndex)
            Else
                For Each Row As DataGridViewRow In WrkGrd.SelectedRows
                    WrkGrd.Rows.Remove(Row)
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' Reports whether any cell in the row has a red fore colour, the mark Paste leaves.
    ''' System.Drawing Color equality also compares the named-colour state, so Color.Red matches
    ''' while a red built from ARGB values does not.
    ''' </summary>
    Public Function RowHasRed(ByVal WrkGrd As DataGridView, ByVal RowInd As Integer) As Boolean

        ' returns true if any cell in the row is colored red
        Dim ConPrb As Boolean = False
        For Coln As Integer = 0 To WrkGrd.ColumnCount - 1
            If WrkGrd(Coln, RowInd).Style.ForeColor = Color.Red Then
                ConPrb = True
                Exit For
            End If
        Next
        Return ConPrb

    End Function
    ''' <summary>
    ''' Inserts one blank row at the current cell's row index, pushing that row down; CurrentCell
    ''' must be set.
    ''' </summary>
    Public Sub RowInsert(ByRef WrkGrd As DataGridView)

        ' inserts a row above the one containing the selected cell

        If ActualRows(WrkGrd) > 0 Then WrkGrd.Rows.Insert(WrkGrd.CurrentCell.RowIndex)

    End Sub
    ''' <summary>
    ''' Returns the distinct row indexes of the selected cells, in SelectedCells order and not
    ''' sorted: selected cells (row 2, col 0), (row 2, col 1) and (row 5, col 0) give [2, 5].
    ''' </summary>
    Public Function Selected(ByVal WrkGrd As DataGridView) As List(Of Integer)

        Dim RowLst As New List(Of Integer)
        Dim CelCou As Integer = WrkGrd.GetCellCount(DataGridViewElementStates.Selected)
        If CelCou > 0 Then
            For SelInd As Integer = 0 To CelCou - 1
                If Not RowLst.Contains(WrkGrd.SelectedCells(SelInd).RowIndex) Then RowLst.Add(WrkGrd.SelectedCells(SelInd).RowIndex)
            Next
        End If
        Return RowLst

    End Function
    ''' <summary>
    ''' Builds an HTML page (the Tag as title and heading, the full drawing name from
    ''' SupExtEditor.DwgFull, the current date and time, then the GridToHtml table) and opens it
    ''' through the shell with Process.Start. The page always goes to default.htm in the temp
    ''' folder, so each call replaces the last one.
    ''' </summary>
    Public Sub SendToBrowser(ByVal WrkGrd As DataGridView)

        If ActualRows(WrkGrd) > 0 Then

            ' Row headers are hidden while the page is built so GridToHtml leaves out the
            ' row-number column, then restored.
            Dim OrgVis As Boolean = WrkGrd.RowHeadersVisible
            WrkGrd.RowHeadersVisible = False
            WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)

            Dim StrBld As String = "<html>"
            ' Tag line breaks are removed in the page title but become <br> in the heading.
            StrBld &= "<head><title>" & WrkGrd.Tag.ToString.Replace(vbCrLf, "") & "</title></head>"
            StrBld &= "<body 'align='center' style='font-family: " & WrkGrd.DefaultCellStyle.Font.Name & "; font-size: " & WrkGrd.DefaultCellStyle.Font.Size.ToString & "pt;'>"
            StrBld &= "<div align='center'>"

            If SupExtStrings.IsValid(WrkGrd.Tag.ToString) Then StrBld &= "<b>" & WrkGrd.Tag.ToString.Replace(vbCrLf, "<br>") & "</b><br>"
            StrBld &= "<b>" & SupExtEditor.DwgFull(SupExtEditor.ActEdt()) & "</b><br>"
            StrBld &= Format(Now, "Long Date") & "  " & Format(Now, "Long Time") & "<br>"
            StrBld &= "<br>"
            StrBld &= GridToHtml(WrkGrd, "", 0, Nothing)
            StrBld &= "</div></body></html>"

            ' now that the file is built put it to a temporary file and display in the default browser

            Dim TmpFil As String = System.IO.Path.GetTempPath & "default.htm"
            Using SW As New StreamWriter(TmpFil, False, System.Text.Encoding.Default)
                SW.Write(StrBld)
                SW.Close()
            End Using
            WrkGrd.RowHeadersVisible = OrgVis
            Process.Start(TmpFil)

        End If

    End Sub
    ''' <summary>
    ''' Puts every data row, header text included and row headers excluded, on the clipboard as a
    ''' full-row selection; the four grid settings changed for the copy are restored and the
    ''' selection is cleared, so any earlier selection is lost.
    ''' </summary>
    Public Sub SendToClipboard(ByVal WrkGrd As DataGridView)

        If ActualRows(WrkGrd) > 0 Then

            WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
            Dim MltSel As Boolean = WrkGrd.MultiSelect
            Dim CurHdr As Boolean = WrkGrd.RowHeadersVisible
            Dim CurSel As DataGridViewSelectionMode = WrkGrd.SelectionMode
            Dim CurCpy As DataGridViewClipboardCopyMode = WrkGrd.ClipboardCopyMode

            WrkGrd.RowHeadersVisible = False
            WrkGrd.MultiSelect = True
            WrkGrd.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            WrkGrd.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText

            ' The bound leaves out the placeholder: RowCount 5 with add-row on selects rows 0 to
            ' 3.
            For R As Integer = 0 To IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 2, WrkGrd.RowCount - 1)
                WrkGrd.Rows(R).Selected = True
            Next
            Clipboard.SetDataObject(WrkGrd.GetClipboardContent, True)

            ' restore the properties

            WrkGrd.RowHeadersVisible = CurHdr
            WrkGrd.MultiSelect = MltSel
            WrkGrd.SelectionMode = CurSel
            WrkGrd.ClipboardCopyMode = CurCpy
            WrkGrd.ClearSelection()

        End If

    End Sub
    ''' <summary>
    ''' Sends the grid to the running Excel instance, or to a new visible one with a blank workbook
    ''' when GetObject fails. On Error Resume Next stays in force for the rest of the method, so a
    ''' failing Excel call moves on to the next statement without raising. HiQual writes cell by
    ''' cell with fonts, colours, alignment, check marks and pictures; otherwise the grid is pasted
    ''' from the clipboard.
    ''' </summary>
    Public Sub SendToExcel(ByVal WrkGrd As DataGridView, Optional ByVal HiQual As Boolean = False)

        If ActualRows(WrkGrd) > 0 Then

            WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
            Dim XlsAvl As Boolean = False
            On Error Resume Next

            Dim ObjXls As Object = GetObject(, "Excel.Application")
            If Err.Number = 0 Then
                XlsAvl = True
            Else
                ObjXls = CreateObject("Excel.Application")
                ObjXls.Application.Visible = True
                ObjXls.Workbooks.Add()
                XlsAvl = True
            End If
            Err.Clear()

            If XlsAvl Then

                If HiQual Then

                    ' full capability 
                    ObjXls.Calculation = -4135
                    ' Screen updating, interactivity and alerts are switched off during the
                    ' cell-by-cell writes and switched back on, with the calculation mode, at the
                    ' end.
                    ObjXls.ScreenUpdating = False
                    ObjXls.Interactive = False
                    ObjXls.DisplayAlerts = False

                    Dim FntNam As String = WrkGrd.DefaultCellStyle.Font.Name
                    Dim FntSiz As Integer = CInt(WrkGrd.DefaultCellStyle.Font.Size)
                    ' Output starts at the top-left of Excel's current selection: with C5
                    ' selected, headers go in row 5 from column 3 and data from row 6.
                    Dim RowOfs As Integer = ObjXls.Selection.Row
                    Dim ColOfs As Integer = ObjXls.Selection.Column

                    ' first put the headers in place
                    Dim ColCou As Integer = 0
                    Dim RowNum As Integer = 0
                    For Coln As Integer = 0 To WrkGrd.ColumnCount - 1
                        If WrkGrd.Columns(Coln).Visible Then
                            ObjXls.Cells(RowOfs, ColOfs + ColCou).Activate()
                            ObjXls.ActiveCell.WrapText = False
                            ObjXls.ActiveCell.HorizontalAlignment = -4108 ' xlCenter
                            ObjXls.ActiveCell.NumberFormat = "@"
                            ObjXls.ActiveCell.Value = WrkGrd.Columns(Coln).HeaderText
                            ' The grid column's pixel width is scaled by 0.15 for the Excel column
                            ' width, so 100 pixels gives 15.
                            ObjXls.ActiveCell.ColumnWidth = WrkGrd.Columns(Coln).Width * 0.15
                            ObjXls.ActiveCell.Font.Name = FntNam
                            ObjXls.ActiveCell.Font.Size = FntSiz
                            ObjXls.ActiveCell.Font.Bold = True
                            ColCou += 1
                        End If
                    Next
                    RowNum += 1

                    ' output the grid data
                    Dim ProMax As Integer = If(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount)
                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing: ", ProMax)
                    For Rown As Integer = 0 To ProMax - 1
                        ' Only visible rows and columns are written. RowNum and ColCou count what
                        ' was actually written, so hidden ones leave no gaps; the progress bar
                        ' still steps once per data row.
                        If WrkGrd.Rows(Rown).Visible Then
                            ColCou = 0
                            For Coln As Integer = 0 To WrkGrd.ColumnCount - 1
                                If WrkGrd.Columns(Coln).Visible Then
                                    ObjXls.Cells(RowOfs + RowNum, ColOfs + ColCou).Activate()
                                    ObjXls.ActiveCell.Font.Name = FntNam
                                    ObjXls.ActiveCell.Font.Size = FntSiz
                                    If Not WrkGrd.Columns(Coln).CellType Is GetType(DataGridViewImageCell) Then
                                        Dim CelCol As Color = WrkGrd(Coln, Rown).Style.ForeColor
                                        ' A fore colour is applied only when it is not pure black
                                        ' (R, G and B all 0), packed with VB's RGB function.
                                        If CelCol.R <> 0 OrElse CelCol.G <> 0 OrElse CelCol.B <> 0 Then ObjXls.ActiveCell.Font.Color = RGB(CelCol.R, CelCol.G, CelCol.B)
                                        If WrkGrd.Columns(Coln).DefaultCellStyle.Font IsNot Nothing Then
                                            If Not WrkGrd.Columns(Coln).DefaultCellStyle.Font.Name = FntNam Then
                                                ObjXls.ActiveCell.Font.Name = WrkGrd.Columns(Coln).DefaultCellStyle.Font.Name
                                            End If
                                        End If
                                    End If
                                    ' Only the three middle alignments of the column default style
                                    ' set Excel's horizontal alignment; others keep what was set
                                    ' before.
                                    Select Case WrkGrd.Columns(Coln).DefaultCellStyle.Alignment
                                        Case DataGridViewContentAlignment.MiddleCenter : ObjXls.ActiveCell.HorizontalAlignment = -4108
                                        Case DataGridViewContentAlignment.MiddleLeft : ObjXls.ActiveCell.HorizontalAlignment = -4131
                                        Case DataGridViewContentAlignment.MiddleRight : ObjXls.ActiveCell.HorizontalAlignment = -4152
                                    End Select

                                    ' if it is a checkbox column then insert a Wingding character

                                    If WrkGrd.Columns(Coln).CellType Is GetType(DataGridViewCheckBoxCell) Then
                                        ' Check box cells are written as one of two Wingdings
                                        ' characters, chosen by whether Value equals True.
                                        ObjXls.ActiveCell.Font.Name = "Wingdings"
                                        If WrkGrd(Coln, Rown).Value = True Then
                                            ObjXls.ActiveCell.Value = "ý"
                                        Else
                                            ObjXls.ActiveCell.Value = "¨"
                                        End If

                                        ' if there is a image column then insert a bitmap

                                    ElseIf WrkGrd.Columns(Coln).CellType Is GetType(DataGridViewImageCell) Or WrkGrd(Coln, Rown).Value.GetType().Name = "Bitmap" Then
                                        Dim ImgBmp As Bitmap = CType(WrkGrd(Coln, Rown).Value, Bitmap)
                                        Dim TmpFil As String = System.IO.Path.GetTempPath & "tempfile.bmp"
                                        ImgBmp.Save(TmpFil)
                                        Dim IconW As Single = ImgBmp.Width * 0.75
                                        Dim IconH As Single = ImgBmp.Height * 0.75
                                        Dim CenterX As Single = ObjXls.ActiveCell.Left + (ObjXls.ActiveCell.Width / 2) - (IconW / 2)
                                        Dim CenterY As Single = ObjXls.ActiveCell.Top + 2
                                        ObjXls.ActiveSheet.Shapes.AddPicture(TmpFil, False, True, CenterX, CenterY, IconW, IconH)
                                        System.IO.File.Delete(TmpFil)
                                    Else
                                        ' Any other cell is written as its trimmed formatted text,
                                        ' so column formats set on the grid carry over as text.
                                        ObjXls.ActiveCell.Value = WrkGrd(Coln, Rown).FormattedValue.ToString.Trim
                                    End If
                                    ColCou += 1
                                End If
                            Next
                            RowNum += 1
                        End If
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                    Next

                    ' finish the processing
                    ObjXls.ActiveSheet.Columns.AutoFit()
                    ' After every column is auto-fitted, the active cell moves to column 1 on the
                    ' row just below the last one written.
                    ObjXls.Cells(RowOfs + RowNum, 1).Activate()
                    ObjXls.DisplayAlerts = True
                    ObjXls.Interactive = True
                    ObjXls.Calculation = -4105
                    ObjXls.ScreenUpdating = True
                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt())

                Else

                    ' Plain mode: the grid is copied through SendToClipboard and pasted at Excel's
                    ' active selection, then given the grid's font and auto-fitted.
                    SendToClipboard(WrkGrd)
                    ObjXls.ActiveSheet.Paste()
                    ObjXls.Selection.Font.Name = WrkGrd.Font.Name
                    ObjXls.Selection.Font.Size = WrkGrd.Font.Size
                    ObjXls.Selection.Columns.AutoFit()

                End If

            End If
            ObjXls = Nothing

        End If

    End Sub
    ''' <summary>
    ''' Saves through a dialog to CSV, HTML or XML, chosen by the extension of the typed file name;
    ''' any other extension writes nothing. OverwritePrompt is off and WriteAllText is told not to
    ''' append, so an existing file is replaced. The .htm output is only the bare table from
    ''' GridToHtml.
    ''' </summary>
    Public Sub SendToFile(ByVal WrkGrd As DataGridView)

        If ActualRows(WrkGrd) > 0 Then

            WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
            Dim SavDlg As New SaveFileDialog
            SavDlg.Title = "Save Grid Contents"
            SavDlg.Filter = "Comma Separated Values (*.csv)" & "|*." & "csv" & "|Hypertext Markup Language (*.htm)" & "|*." & "htm" & "|Extensible Markup Language (*.xml)" & "|*." & "xml"
            SavDlg.FilterIndex = 1
            SavDlg.OverwritePrompt = False
            If SavDlg.ShowDialog <> DialogResult.OK Then Exit Sub

            Dim FilNam As String = SavDlg.FileName
            If SupExtStrings.IsValid(FilNam) Then
                Dim GrdTxt As String = ""
                Select Case System.IO.Path.GetExtension(FilNam).ToUpper
                    Case ".CSV" : GrdTxt = GridToCSV(WrkGrd) : My.Computer.FileSystem.WriteAllText(FilNam, GrdTxt, False)
                    Case ".HTM" : GrdTxt = GridToHtml(WrkGrd, "", 0, Nothing) : My.Computer.FileSystem.WriteAllText(FilNam, GrdTxt, False)
                    Case ".XML" : GrdTxt = GridToXML(WrkGrd) : My.Computer.FileSystem.WriteAllText(FilNam, GrdTxt, False)
                End Select
            End If

        End If

    End Sub
    ''' <summary>
    ''' Echoes the grid to the command line as fixed-width text, with the Tag and a dashed underline
    ''' as title. The loops run over RowCount, so the add-row placeholder prints as a line of
    ''' spaces.
    ''' </summary>
    Public Sub SendToList(ByVal WrkGrd As DataGridView)

        'displays the grid as a List

        If ActualRows(WrkGrd) > 0 Then

            WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)

            Dim ColLen As New List(Of Integer)
            For Coln As Integer = 0 To WrkGrd.ColumnCount - 1
                Dim ColWid As Integer = 0
                For Rown As Integer = 0 To WrkGrd.RowCount - 1
                    ' Each column's width is its longest value text plus 2 (longest "Steel" gives
                    ' 7); header text is not measured, and LSet cuts a longer header down to that
                    ' width.
                    If WrkGrd(Coln, Rown).Value IsNot Nothing Then ColWid = Math.Max(ColWid, WrkGrd(Coln, Rown).Value.ToString.Length)
                Next
                ColLen.Add(ColWid + 2)
            Next

            SupExtEditor.EchoString(SupExtEditor.ActEdt(), Nothing, True)
            ' A non-zero Tag length counts as True; the underline is as many dashes as the title
            ' has characters.
            If WrkGrd.Tag.Length Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), CStr(WrkGrd.Tag), True)
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), CStr(StrDup(WrkGrd.Tag.Length, "-")), True)
            End If

            Dim OutLin As String = ""
            For Coln As Integer = 0 To WrkGrd.ColumnCount - 1
                Dim Cel As String = LSet(WrkGrd.Columns(Coln).HeaderText, ColLen(Coln))
                OutLin &= Cel

            Next
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), OutLin, True)

            For Rown As Integer = 0 To WrkGrd.RowCount - 1
                OutLin = ""
                For Coln As Integer = 0 To WrkGrd.ColumnCount - 1
                    If WrkGrd(Coln, Rown).Value IsNot Nothing Then
                        Dim Cel As String = LSet(WrkGrd(Coln, Rown).Value.ToString, ColLen(Coln))
                        OutLin &= Cel
                    Else
                        OutLin &= StrDup(ColLen(Coln), " ")
                    End If
                Next
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), OutLin, True)
            Next

        End If

    End Sub
    ''' <summary>
    ''' Places the grid as one MText at a picked upper-left point, with tab-separated cells and \P
    ''' paragraph breaks between lines. A Tag of "T" and rows a|b and c|d give
    ''' "T\Pa&lt;tab&gt;b\Pc&lt;tab&gt;d"; an empty Tag still adds a leading \P, since only Nothing
    ''' skips it. The owning form is hidden and disabled during the pick and shown again whether or
    ''' not a point was picked.
    ''' </summary>
    Public Sub SendToMtext(ByVal WrkGrd As DataGridView)

        If ActualRows(WrkGrd) > 0 Then
            Dim CurFrm As Form = Nothing
            If WrkGrd.Parent IsNot Nothing Then
                CurFrm = WrkGrd.FindForm
                CurFrm.Hide()
                CurFrm.Enabled = False
            End If

            Dim MtxStr As String = ""
            If WrkGrd.Tag IsNot Nothing Then MtxStr &= WrkGrd.Tag & "\P"
            For Rown As Integer = 0 To ActualRows(WrkGrd) - 1
                Dim OutLin As String = ""
                For Coln As Integer = 0 To WrkGrd.ColumnCount - 1
                    OutLin &= IIf(Coln > 0, vbTab, "")
                    OutLin &= Convert.ToString(WrkGrd(Coln, Rown).Value)
                Next
                MtxStr &= OutLin
                MtxStr &= IIf(Rown < ActualRows(WrkGrd) - 1, "\P", "")
            Next

            Dim UprLft As New PromptPointOptions(vbCrLf & "DS> Upper Left Corner:")
            Dim UprPnt As PromptPointResult = SupExtEditor.ActEdt().GetPoint(UprLft)
            If UprPnt.Status = PromptStatus.OK Then
                Dim Pt1 As Point3d = UprPnt.Value
                Dim Dwg As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                Using Trn As Transaction = Dwg.TransactionManager.StartTransaction
                    Dim BlkTbl As BlockTable = Dwg.BlockTableId.GetObject(OpenMode.ForWrite)
                    Dim BlkTblRec As BlockTableRecord = Trn.GetObject(Dwg.CurrentSpaceId, OpenMode.ForWrite)
                    Using MtxDbj As New MText
                        MtxDbj.SetDatabaseDefaults(Dwg)
                        MtxDbj.Location = Pt1
                        MtxDbj.Attachment = AttachmentPoint.TopLeft
                        ' Width 0 lets the text lay out at its natural width; once the entity is
                        ' in the database, the width is set to 5% more than the measured
                        ' ActualWidth.
                        MtxDbj.Width = 0
                        MtxDbj.Contents = MtxStr
                        BlkTblRec.AppendEntity(MtxDbj)
                        Trn.AddNewlyCreatedDBObject(MtxDbj, True)
                        MtxDbj.Width = MtxDbj.ActualWidth * 1.05
                    End Using
                    Trn.Commit()
                End Using
            End If
            If WrkGrd.Parent IsNot Nothing Then
                CurFrm.Enabled = True
                CurFrm.Show()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Builds a CAD Table at a picked upper-left point and returns its ObjectId, or ObjectId.Null
    ''' when the grid has no data rows or the pick is cancelled. The title row comes from Tag unless
    ''' the current table style suppresses it. A header row is added only when the style shows one
    ''' and the grid's column headers are visible. HedOfs counts these leading rows.
    ''' </summary>
    Public Function SendToTable(ByVal WrkGrd As DataGridView) As ObjectId

        Dim RetVal As ObjectId = ObjectId.Null

        If ActualRows(WrkGrd) > 0 Then
            WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)

            ' hide the form if there is one
            Dim CurFrm As Form = Nothing
            If WrkGrd.Parent IsNot Nothing Then
                CurFrm = WrkGrd.FindForm
                If CurFrm IsNot Nothing Then
                    CurFrm.Hide()
                    CurFrm.Enabled = False
                End If
            End If

            Dim UprLft As New PromptPointOptions(vbCrLf & "DS> Pick Upper Left Corner:")
            Dim UprPnt As PromptPointResult = SupExtEditor.ActEdt().GetPoint(UprLft)
            If UprPnt.Status = PromptStatus.OK Then

                Dim Pt1 As Point3d = UprPnt.Value
                Dim Dwg As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

                Using Trn As Transaction = Dwg.TransactionManager.StartTransaction

                    ' Access the Blocks and current space tables

                    Dim BlkTbl As BlockTable = Dwg.BlockTableId.GetObject(OpenMode.ForWrite)
                    Dim BlkTblRec As BlockTableRecord = Trn.GetObject(Dwg.CurrentSpaceId, OpenMode.ForWrite)
                    Dim DxfTab As TableStyle = Trn.GetObject(Dwg.Tablestyle, OpenMode.ForRead)
                    Dim HedOfs As Integer = 0
                    Dim RowCou As Integer = If(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount)
                    Dim ColCou As Integer = WrkGrd.ColumnCount
                    ' The data-row text height of the current table style drives every row height
                    ' and column width set below.
                    Dim TxtHgt As Double = DxfTab.TextHeight(RowType.DataRow)

                    ' RowCou grows by one for each leading row: 5 data rows with title and header
                    ' both shown give a 7-row table, with data starting at table row 2.
                    If Not DxfTab.IsTitleSuppressed Then
                        RowCou += 1
                        HedOfs += 1
                    End If
                    If Not DxfTab.IsHeaderSuppressed And WrkGrd.ColumnHeadersVisible Then
                        RowCou += 1
                        HedOfs += 1
                    End If

                    Dim ColMax(ColCou - 1) As Integer

                    Using Tbl As New Table
                        Tbl.SetDatabaseDefaults(Dwg)
                        ' Inserts enough rows and columns after the first one to bring the new
                        ' table, whatever size it starts at, up to RowCou by ColCou.
                        Tbl.InsertRows(1, 1.0, RowCou - Tbl.Rows.Count)
                        Tbl.InsertColumns(1, 1.0, ColCou - Tbl.Columns.Count)
                        Tbl.Position = Pt1

                        If Not DxfTab.IsTitleSuppressed Then
                            Tbl.Cells(0, 0).TextString = WrkGrd.Tag.ToString
                            Tbl.Rows(0).Height = DxfTab.TextHeight(RowType.TitleRow) * 1.5
                        End If
                        If Not DxfTab.IsHeaderSuppressed And WrkGrd.ColumnHeadersVisible Then
                            For Coln As Integer = 0 To ColCou - 1
                                Dim ColNam As String = WrkGrd.Columns(Coln).HeaderText
                                ' Headers go in the last leading row (HedOfs - 1), and their
                                ' lengths seed the column widths.
                                Tbl.Cells(HedOfs - 1, Coln).TextString = ColNam
                                ColMax(Coln) = ColNam.Length
                            Next
                        End If

                        For Rown As Integer = 0 To WrkGrd.RowCount - 1
                            For Coln As Integer = 0 To ColCou - 1
                                ' The loop runs over RowCount, but the placeholder row's values
                                ' are Nothing and are skipped, so no write goes past the table's
                                ' last row.
                                If WrkGrd(Coln, Rown).Value IsNot Nothing Then
                                    Dim FntClr As Color = Nothing
                                    Dim CelTxt As String = WrkGrd(Coln, Rown).FormattedValue.ToString
                                    ' Text of the form "<<Name>>" becomes a block cell through
                                    ' SupExtTable.SetBlock, so "<<DOOR>>" inserts block DOOR;
                                    ' "<<>>" is treated as ordinary text. Block cells do not count
                                    ' toward column width.
                                    If CelTxt.StartsWith("<<") And CelTxt.EndsWith(">>") And CelTxt <> "<<>>" Then
                                        Dim BlkNam As String = CelTxt.Substring(2, CelTxt.Length - 4)
                                        SupExtTable.SetBlock(Tbl, HedOfs + Rown, Coln, BlkNam, 0)
                                    Else
                                        Tbl.Cells(HedOfs + Rown, Coln).TextString = CelTxt
                                        ' Alignment comes from the column default style through
                                        ' Data2Acad, not from the cell's own style.
                                        CType(Tbl.Cells(HedOfs + Rown, Coln), CellRange).Alignment = Data2Acad(WrkGrd.Columns(Coln).DefaultCellStyle.Alignment)
                                        ' temp fix black as MText color index 7
                                        If SupExtColorSys.IsBlack(WrkGrd(Coln, Rown).Style.ForeColor) Then
                                            CType(Tbl.Cells(HedOfs + Rown, Coln), CellRange).ContentColor = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByColor, 7)
                                        Else
                                            CType(Tbl.Cells(HedOfs + Rown, Coln), CellRange).ContentColor = SupExtColorAcd.System2Color(WrkGrd(Coln, Rown).Style.ForeColor)
                                        End If
                                        ColMax(Coln) = Math.Max(ColMax(Coln), CelTxt.Length)
                                        ' The cell's back colour becomes the table cell background
                                        ' unless SupExtColorSys judges it white or black.
                                        FntClr = WrkGrd.Rows(Rown).Cells(Coln).Style.BackColor
                                        If Not SupExtColorSys.IsWhite(FntClr) And Not SupExtColorSys.IsBlack(FntClr) Then CType(Tbl.Cells(HedOfs + Rown, Coln), CellRange).BackgroundColor = Teigha.Colors.Color.FromRgb(FntClr.R, FntClr.G, FntClr.B)
                                    End If
                                End If
                            Next
                        Next

                        ' Sizing from the text height h: each row is 1.2h, and each column is
                        ' longest characters × 1.1h + h, so h 2.5 and 10 characters give 10 × 2.75
                        ' + 2.5 = 30. A column with no text gets just h.
                        For Rown As Integer = 0 To RowCou - 1
                            Tbl.Rows(Rown).Height = TxtHgt * 1.2
                        Next
                        For Coln As Integer = 0 To ColCou - 1
                            Tbl.Columns(Coln).Width = ColMax(Coln) * (TxtHgt * 1.1) + TxtHgt
                        Next
                        Tbl.GenerateLayout()

                        BlkTblRec.AppendEntity(Tbl)
                        Trn.AddNewlyCreatedDBObject(Tbl, True)
                        RetVal = Tbl.ObjectId
                        Trn.Commit()
                    End Using
                End Using

                ' The view is redrawn after the commit so the new table shows at once.
                SupExtEditor.Redraw(SupExtEditor.ActEdt(), Nothing, 1)

            End If
            If WrkGrd.Parent IsNot Nothing Then
                CurFrm.Enabled = True
                CurFrm.Show()
            End If
        End If

        Return RetVal

    End Function
    ''' <summary>
    ''' Sends the grid to the running Word instance, or to a new visible one with a new document. As
    ''' in SendToExcel, On Error Resume Next covers the rest of the method. HiQual builds a bordered
    ''' Word table at the selection, cell by cell; otherwise the clipboard copy is pasted.
    ''' </summary>
    Public Sub SendToWord(ByVal WrkGrd As DataGridView, Optional ByVal HiQual As Boolean = False)

        If ActualRows(WrkGrd) > 0 Then
            WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
            Dim WrdAvl As Boolean = False
            On Error Resume Next

            Dim ObjWrd As Object = GetObject(, "Word.Application")
            If Err.Number = 0 Then
                WrdAvl = True
            Else
                ObjWrd = CreateObject("Word.Application")
                ObjWrd.Application.Visible = True
                ObjWrd.Documents.Add()
                WrdAvl = True
            End If
            Err.Clear()

            If WrdAvl Then

                If HiQual Then

                    ' first count the number of columns that will be shown
                    Dim ColCou As Integer = 0
                    ' The Word table gets only as many columns as the grid has visible columns.
                    For Coln As Integer = 0 To WrkGrd.ColumnCount - 1
                        If WrkGrd.Columns(Coln).Visible Then ColCou += 1
                    Next

                    ' Add a table to Word with the desired number of rows and columns
                    Dim RowCou As Integer = If(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount, WrkGrd.RowCount + 1)
                    ' One header row plus the data rows: with the placeholder on, RowCount already
                    ' holds one extra row (4 data rows give RowCount 5, so 5 table rows); without
                    ' it, one is added. Hidden rows are not written, so they leave empty rows at
                    ' the end of the table.
                    Dim SelRng As Object = ObjWrd.Selection.Range
                    Dim NewTab As Object = ObjWrd.ActiveDocument.Tables.Add(SelRng, RowCou, ColCou, , 1)
                    NewTab.Borders.InsideLineStyle = 1
                    NewTab.Borders.OutsideLineStyle = 1
                    Dim FntNam As String = WrkGrd.DefaultCellStyle.Font.Name
                    Dim FntSiz As Integer = CInt(WrkGrd.DefaultCellStyle.Font.Size)

                    ' first output the headers
                    Dim ColNum As Integer = 0
                    For Coln As Integer = 0 To WrkGrd.ColumnCount - 1
                        If WrkGrd.Columns(Coln).Visible Then
                            NewTab.Cell(1, ColNum + 1).Range.Text = WrkGrd.Columns(Coln).HeaderText
                            NewTab.Cell(1, ColNum + 1).Range.Font.Name = FntNam
                            NewTab.Cell(1, ColNum + 1).Range.Font.Size = FntSiz
                            NewTab.Cell(1, ColNum + 1).Range.Font.Bold = True
                            ColNum += 1
                        End If
                    Next
                    ' Word cells are 1-based: headers go in row 1, and data row RowNum goes in
                    ' table row RowNum + 1.
                    Dim RowNum As Integer = 1

                    ' add the contents of the grid to the table
                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing: ", RowCou)
                    For Rown As Integer = 0 To ActualRows(WrkGrd) - 1
                        If WrkGrd.Rows(Rown).Visible Then
                            ColNum = 0
                            For Coln As Integer = 0 To WrkGrd.ColumnCount - 1
                                If WrkGrd.Columns(Coln).Visible Then
                                    NewTab.Cell(RowNum + 1, ColNum + 1).Range.Font.Name = FntNam
                                    NewTab.Cell(RowNum + 1, ColNum + 1).Range.Font.Size = FntSiz
                                    If Not WrkGrd.Columns(Coln).CellType Is GetType(DataGridViewImageCell) Then
                                        Dim CelCol As Color = WrkGrd(Coln, Rown).Style.ForeColor
                                        If CelCol.R <> 0 OrElse CelCol.G <> 0 OrElse CelCol.B <> 0 Then NewTab.Cell(RowNum + 1, ColNum + 1).Range.Font.Color = RGB(CelCol.R, CelCol.G, CelCol.B)
                                        If WrkGrd.Columns(Coln).DefaultCellStyle.Font IsNot Nothing Then
                                            If Not WrkGrd.Columns(Coln).DefaultCellStyle.Font.Name = FntNam Then
                                                NewTab.Cell(RowNum + 1, ColNum + 1).Range.Font.Name = WrkGrd.Columns(Coln).DefaultCellStyle.Font.Name
                                            End If
                                        End If
                                    End If

                                    ' if it is a checkbox column then insert a Wingding character
                                    If WrkGrd.Columns(Coln).CellType Is GetType(DataGridViewCheckBoxCell) Then
                                        ' Check box cells become one of two Wingdings characters,
                                        ' chosen by whether Value equals True.
                                        NewTab.Cell(RowNum + 1, ColNum + 1).Range.Font.Name = "Wingdings"
                                        If WrkGrd(Coln, Rown).Value = True Then
                                            NewTab.Cell(RowNum + 1, ColNum + 1).Range.Text = "ý"
                                        Else
                                            NewTab.Cell(RowNum + 1, ColNum + 1).Range.Text = "¨"
                                        End If

                                        ' if there is a image column then insert a bitmap

                                    ElseIf WrkGrd.Columns(Coln).CellType Is GetType(DataGridViewImageCell) Then
                                        Dim ImgBmp As Bitmap = CType(WrkGrd(Coln, Rown).Value, Bitmap)
                                        ' Images pass through a temp bitmap file, inserted in the
                                        ' cell as an inline picture and then deleted.
                                        Dim TmpFil As String = System.IO.Path.GetTempPath & "tempfile.bmp"
                                        ImgBmp.Save(TmpFil)
                                        Dim SelCel As Object = NewTab.Cell(RowNum + 1, ColNum + 1).Range
                                        ObjWrd.ActiveDocument.InlineShapes.AddPicture(TmpFil, False, True, SelCel)
                                        System.IO.File.Delete(TmpFil)
                                    Else
                                        ' Other cells take their trimmed formatted text.
                                        NewTab.Cell(RowNum + 1, ColNum + 1).Range.Text = WrkGrd(Coln, Rown).FormattedValue.ToString.Trim
                                    End If
                                    ColNum += 1
                                End If
                            Next
                            RowNum += 1
                        End If
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                        ' DoEvents after each row keeps the host responsive during long exports.
                        SupGenSystem.DoEvents()
                    Next

                    ' finish the processing
                    NewTab.Columns.AutoFit()
                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt())

                Else

                    ' Plain mode: the grid is copied through SendToClipboard, the selection's font
                    ' is set and the selection collapsed, and the clipboard is pasted there.
                    SendToClipboard(WrkGrd)
                    ObjWrd.Selection.Font.Name = WrkGrd.Font.Name
                    ObjWrd.Selection.Font.Size = WrkGrd.Font.Size
                    ObjWrd.Selection.Collapse(Direction:=1)
                    ObjWrd.Selection.Paste()

                End If

            End If
            ObjWrd = Nothing

        End If

    End Sub
    ''' <summary>
    ''' Sorts by column index: "A" ascends, "D" descends, and any other string does nothing; grids
    ''' with fewer than two data rows are left alone.
    ''' </summary>
    Public Sub Sort(ByVal WrkGrd As DataGridView, ByVal ColInd As Integer, Optional ByVal SrtDir As String = "A")

        If ActualRows(WrkGrd) > 1 Then
            If SrtDir = "A" Then
                WrkGrd.Sort(WrkGrd.Columns(ColInd), ListSortDirection.Ascending)
            ElseIf SrtDir = "D" Then
                WrkGrd.Sort(WrkGrd.Columns(ColInd), ListSortDirection.Descending)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Same as the index form, but finds the column by name.
    ''' </summary>
    Public Sub Sort(ByVal WrkGrd As DataGridView, ByVal ColNam As String, Optional ByVal SrtDir As String = "A")

        If ActualRows(WrkGrd) > 1 Then
            If SrtDir = "A" Then
                WrkGrd.Sort(WrkGrd.Columns(ColNam), ListSortDirection.Ascending)
            ElseIf SrtDir = "D" Then
                WrkGrd.Sort(WrkGrd.Columns(ColNam), ListSortDirection.Descending)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Replaces the grid's columns and rows with comma-separated file text, one line per row.
    ''' Fields are split on every comma, with no quote handling, and trimmed. Columns get blank
    ''' headers, and their count is the widest line. The result is True once filling completes; read
    ''' errors are not caught here.
    ''' </summary>
    Private Function CSVToGrid(ByVal WrkGrd As DataGridView, ByVal FilNam As String) As Boolean

        Dim ReadOk As Boolean = False
        Using SR As New StreamReader(FilNam)

            Dim ColCou As Integer = 0
            Dim GrdDat As String = SR.ReadToEnd
            SR.Close()
            ' Dropping a trailing CRLF avoids an empty last row; splitting on CR leaves a LF at
            ' the start of later lines, and Trim removes it from the first field.
            If GrdDat.EndsWith(vbNewLine) Then GrdDat = GrdDat.Substring(0, GrdDat.Length - 2)
            Dim AllRow() As String = GrdDat.Split(CChar(vbCr))
            Dim RowCou As Integer = AllRow.Length

            ' find max column count 
            For Rown As Integer = 0 To RowCou - 1
                Dim RowCol() As String = AllRow(Rown).Split(","c)
                ColCou = Math.Max(ColCou, RowCol.Length)
            Next

            WrkGrd.SuspendLayout()
            WrkGrd.Columns.Clear()
            WrkGrd.Rows.Clear()

            ' append the row and columns -- as needed to hold the data
            If ColCou > 0 Then
                For Colx As Integer = 1 To ColCou
                    WrkGrd.Columns.Add(SupExtDateTime.DateTimeKey(Nothing), "")
                Next
            End If
            ' Split always returns at least one line, so RowCou is never zero here; an empty file
            ' gives one row with a single blank cell.
            WrkGrd.Rows.Add(RowCou)
            For Rown As Integer = 0 To RowCou - 1
                Dim RowCol() As String = AllRow(Rown).Split(","c)
                For Coln As Integer = 0 To RowCol.Length - 1
                    WrkGrd(Coln, Rown).Value = RowCol(Coln).Trim
                Next
            Next

            WrkGrd.ResumeLayout()
            WrkGrd.Refresh()
            ReadOk = True

        End Using
        Return ReadOk

    End Function
    ''' <summary>
    ''' Maps a grid alignment to a table cell alignment one to one; NotSet or any unlisted value
    ''' becomes MiddleLeft.
    ''' </summary>
    Private Function Data2Acad(ByVal CelAli As DataGridViewContentAlignment) As CellAlignment
        Dim RetVal As CellAlignment = CellAlignment.MiddleLeft
        Select Case CelAli
            Case DataGridViewContentAlignment.BottomCenter : RetVal = CellAlignment.BottomCenter
            Case DataGridViewContentAlignment.BottomLeft : RetVal = CellAlignment.BottomLeft
            Case DataGridViewContentAlignment.BottomRight : RetVal = CellAlignment.BottomRight
            Case DataGridViewContentAlignment.MiddleCenter : RetVal = CellAlignment.MiddleCenter
            Case DataGridViewContentAlignment.MiddleLeft : RetVal = CellAlignment.MiddleLeft
            Case DataGridViewContentAlignment.MiddleRight : RetVal = CellAlignment.MiddleRight
            Case DataGridViewContentAlignment.TopCenter : RetVal = CellAlignment.TopCenter
            Case DataGridViewContentAlignment.TopLeft : RetVal = CellAlignment.TopLeft
            Case DataGridViewContentAlignment.TopRight : RetVal = CellAlignment.TopRight
        End Select
        Return RetVal
    End Function

    ''' <summary>
    ''' Fills like FillFromData but stores each value as it is, not trimmed text, and leaves Tag
    ''' unchanged.
    ''' </summary>
    Public Sub GridFromTable(ByRef TarGrd As DataGridView, ByVal SrcDat As DataTable)
        ' Stores the Data Table into the DataGridView

        TarGrd.SuspendLayout()
        Dim OldAuto As DataGridViewAutoSizeColumnMode = TarGrd.AutoSizeColumnsMode
        TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnMode.None
        TarGrd.Rows.Clear()
        TarGrd.Columns.Clear()
        For Each DatCol As DataColumn In SrcDat.Columns
            TarGrd.Columns.Add(DatCol.ColumnName, DatCol.ColumnName)
        Next
        If SrcDat.Rows.Count > 0 Then
            TarGrd.Rows.Add(SrcDat.Rows.Count)
            For Rown As Integer = 0 To SrcDat.Rows.Count - 1
                For Coln As Integer = 0 To SrcDat.Columns.Count - 1
                    TarGrd(Coln, Rown).Value = SrcDat.Rows(Rown).Item(Coln)
                Next
            Next
        End If
        TarGrd.AutoSizeColumnsMode = OldAuto
        TarGrd.ResumeLayout()

    End Sub
    ''' <summary>
    ''' Binds the grid to the first table of a DataSet read from an XML file; the file must yield at
    ''' least one table. XML in the GridToXML layout gives a table named RowData with one column per
    ''' cell element.
    ''' </summary>
    Public Sub GridFromXML(ByVal WrkGrd As DataGridView, ByVal FilNam As String)

        ' Existing columns are cleared first so the binding creates its own columns from the
        ' table.
        WrkGrd.Columns.Clear()
        Using XmlRdr As XmlReader = XmlReader.Create(FilNam, New XmlReaderSettings())
            Using DatSet As New DataSet
                DatSet.ReadXml(XmlRdr)
                WrkGrd.DataSource = DatSet.Tables(0)
            End Using
        End Using

    End Sub
    ''' <summary>
    ''' Returns the header texts and then every row, the placeholder included, as comma-joined lines
    ''' with no quoting; the placeholder becomes a line of bare commas, such as ",," for three
    ''' columns.
    ''' </summary>
    Public Function GridToCSV(ByVal WrkGrd As DataGridView) As String

        Dim ColNam As String = ""
        Dim StrBld As New System.Text.StringBuilder
        ' add columns
        For Col As Integer = 0 To WrkGrd.Columns.Count - 1
            ColNam &= IIf(Col > 0, ",", "")
            ColNam &= WrkGrd.Columns(Col).HeaderText
        Next
        StrBld.AppendLine(ColNam)
        ' add rows
        For row As Integer = 0 To WrkGrd.Rows.Count - 1
            ColNam = ""
            For coln As Integer = 0 To WrkGrd.Columns.Count - 1
                ColNam &= IIf(coln > 0, ",", "")
                ' A Nothing value adds nothing, so an empty cell becomes an empty field.
                ColNam &= WrkGrd.Rows(row).Cells(coln).Value
            Next
            StrBld.AppendLine(ColNam)
        Next

        Return StrBld.ToString

    End Function
    ''' <summary>
    ''' Returns an HTML table of the visible rows and columns. Font name and size default to the
    ''' grid's default cell style, with the size rounded by CInt (8.25 becomes 8). Grid lines
    ''' default to on unless CellBorderStyle is None. Per-cell font colour and face, column
    ''' alignment, check boxes and images are all carried over.
    ''' </summary>
    Public Function GridToHtml(ByVal WrkGrd As DataGridView, Optional ByVal FntNam As String = "", Optional ByVal FntSiz As Integer = 0,
                               Optional ByVal GrdLin As Object = Nothing) As String

        If FntNam = "" Then FntNam = WrkGrd.DefaultCellStyle.Font.Name
        If FntSiz = 0 Then FntSiz = CInt(WrkGrd.DefaultCellStyle.Font.Size)
        If GrdLin Is Nothing Then GrdLin = IIf(WrkGrd.CellBorderStyle = DataGridViewCellBorderStyle.None, False, True)

        Dim StrBld As New System.Text.StringBuilder
        StrBld.AppendLine("<table style='font-family: " & FntNam & "; font-size: " & FntSiz.ToString & "pt; border-collapse: collapse' border='" & IIf(GrdLin = True, "1", "0") & "' bordercolor='" & "#000000" & "' cellpadding='2'>")

        'Add headers
        If WrkGrd.ColumnHeadersVisible Then
            StrBld.AppendLine("<tr>")
            ' A blank corner cell keeps the header row aligned with the row-number column added
            ' below.
            If WrkGrd.RowHeadersVisible Then StrBld.AppendLine("<td>&nbsp;</td>")
            For Col As Integer = 0 To WrkGrd.ColumnCount - 1
                If WrkGrd.Columns(Col).Visible Then
                    StrBld.AppendLine("<td bgcolor='#E0E0E0' align='center' valign='middle'><b>&nbsp;" & WrkGrd.Columns(Col).HeaderText & "&nbsp;</b></td>")
                End If
            Next
            StrBld.AppendLine("</tr>")
        End If

        'add rows
        For Row As Integer = 0 To ActualRows(WrkGrd) - 1
            If WrkGrd.Rows(Row).Visible Then
                StrBld.AppendLine("<tr>")
                If WrkGrd.RowHeadersVisible Then
                    ' we need to get the row (record) number as well
                    Dim RowNum As String = CStr(WrkGrd.Rows(Row).HeaderCell.FormattedValue)
                    ' An empty row header becomes a non-breaking space so the cell keeps its
                    ' borders.
                    RowNum = IIf(RowNum.Length = 0, "&nbsp;", RowNum)
                    StrBld.AppendLine("<td align='right' valign='middle'>" & RowNum & "</td>")
                End If
                For Col As Integer = 0 To WrkGrd.ColumnCount - 1
                    If WrkGrd.Columns(Col).Visible Then
                        Dim ColAli As String = ""
                        Dim ColFmt As String = ""
                        Dim FntBeg As String = ""
                        Dim FntEnd As String = ""
                        If Not WrkGrd.Columns(Col).CellType Is GetType(DataGridViewImageCell) Then
                            Dim FntCol As String = ""
                            Dim FntFac As String = ""
                            Dim CelCol As Color = WrkGrd(Col, Row).Style.ForeColor
                            ' A colour tag is added only for a fore colour other than pure black;
                            ' the face is added only when the column's font differs from the table
                            ' font.
                            If CelCol.R <> 0 OrElse CelCol.G <> 0 OrElse CelCol.B <> 0 Then FntCol = "color='#" & SupExtColorSys.ToHexSix(CelCol) & "'"
                            If WrkGrd.Columns(Col).DefaultCellStyle.Font IsNot Nothing Then If Not WrkGrd.Columns(Col).DefaultCellStyle.Font.Name = FntNam Then FntFac = "face='" & WrkGrd.Columns(Col).DefaultCellStyle.Font.Name & "'"
                            ' The three branches build a font tag holding colour and face, colour
                            ' only, or face only; with neither, the cell text has no font tag.
                            If SupExtStrings.IsValid(FntCol) AndAlso SupExtStrings.IsValid(FntFac) Then
                                FntBeg = "<font " & FntCol & " " & FntFac & ">"
                                FntEnd = "</font>"
                            ElseIf SupExtStrings.IsValid(FntCol) AndAlso FntFac.Length = 0 Then
                                FntBeg = "<font " & FntCol & ">"
                                FntEnd = "</font>"
                            ElseIf FntCol.Length = 0 AndAlso SupExtStrings.IsValid(FntFac) Then
                                FntBeg = "<font " & FntFac & ">"
                                FntEnd = "</font>"
                            End If
                        End If
                        ' Each grid alignment becomes a matching align and valign pair; NotSet
                        ' falls back to left and middle.
                        Select Case WrkGrd.Columns(Col).DefaultCellStyle.Alignment
                            Case DataGridViewContentAlignment.NotSet : ColAli = "align='left' valign='middle'"
                            Case DataGridViewContentAlignment.BottomCenter : ColAli = "align='center' valign='bottom'"
                            Case DataGridViewContentAlignment.BottomLeft : ColAli = "align='left' valign='bottom'"
                            Case DataGridViewContentAlignment.BottomRight : ColAli = "align='right' valign='bottom'"
                            Case DataGridViewContentAlignment.MiddleCenter : ColAli = "align='center' valign='middle'"
                            Case DataGridViewContentAlignment.MiddleLeft : ColAli = "align='left' valign='middle'"
                            Case DataGridViewContentAlignment.MiddleRight : ColAli = "align='right' valign='middle'"
                            Case DataGridViewContentAlignment.TopCenter : ColAli = "align='center' valign='top'"
                            Case DataGridViewContentAlignment.TopLeft : ColAli = "align='left' valign='top'"
                            Case DataGridViewContentAlignment.TopRight : ColAli = "align='right' valign='top'"
                        End Select
                        Dim ColVal As String
                        If WrkGrd.Columns(Col).CellType Is GetType(DataGridViewCheckBoxCell) Then
                            ' A check box writes one HTML entity when its value equals True and a
                            ' non-breaking space otherwise.
                            ColVal = "<td " & ColAli & ">" & FntBeg & IIf(WrkGrd(Col, Row).Value = True, "&#8730;", "&nbsp") & FntEnd & "</td>"
                        ElseIf WrkGrd.Columns(Col).CellType Is GetType(DataGridViewImageCell) Then
                            Dim ImgBmp As Bitmap = CType(WrkGrd(Col, Row).Value, Bitmap)
                            'replace View BackColor with transparent
                            For Y As Integer = 0 To ImgBmp.Height - 1
                                For X As Integer = 0 To ImgBmp.Width - 1
                                    ' Pixels exactly equal to ARGB (0,0,0,0) are set to
                                    ' Color.Transparent before the image is embedded.
                                    If ImgBmp.GetPixel(X, Y) = Color.FromArgb(0, 0, 0, 0) Then
                                        ImgBmp.SetPixel(X, Y, Color.Transparent)
                                    End If
                                Next
                            Next
                            ' The picture is embedded inline as a base64 BMP data URI built by
                            ' SupExtImage.ToBase64.
                            ColVal = "<td " & ColAli & "><img border='0' src='data:image/bmp;base64," & SupExtImage.ToBase64(ImgBmp) & "'</td>"
                        Else
                            ColVal = "<td " & ColAli & ">" & FntBeg & WrkGrd(Col, Row).FormattedValue.ToString.Trim & FntEnd & "</td>"
                        End If
                        StrBld.AppendLine(ColVal)
                    End If
                Next
                StrBld.AppendLine("</tr>")
            End If
        Next
        StrBld.AppendLine("</table>")

        Return StrBld.ToString

    End Function
    ''' <summary>
    ''' Returns the grid as XML: a GridData root with one RowData element per row, placeholder
    ''' included, and each cell as an element named after its column's Name. Column names go in as
    ''' element names without escaping, so they must already be valid XML names, while cell text is
    ''' escaped with SecurityElement.Escape.
    ''' </summary>
    Public Function GridToXML(ByVal WrkGrd As DataGridView) As String

        Dim SavBoxStr As String = ""
        Dim StrBld As New System.Text.StringBuilder(10000)
        StrBld.AppendLine("<?xml version='1.0'?>")
        StrBld.AppendLine("<GridData>")
        For row As Integer = 0 To WrkGrd.Rows.Count - 1
            StrBld.AppendLine("  <RowData>")
            For col As Integer = 0 To WrkGrd.Columns.Count - 1
                SavBoxStr = WrkGrd.Columns(col).Name
                ' Formatted values are written, so column formats shape the text, and a Nothing
                ' value becomes an empty element.
                StrBld.AppendLine("    <" & SavBoxStr & ">" & System.Security.SecurityElement.Escape(System.Convert.ToString(WrkGrd.Rows(row).Cells(col).FormattedValue)) & "</" & SavBoxStr & ">")
            Next
            StrBld.AppendLine("  </RowData>")
        Next
        StrBld.AppendLine("</GridData>")

        Return StrBld.ToString

    End Function

End Module

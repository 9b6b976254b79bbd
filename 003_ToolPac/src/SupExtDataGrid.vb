' Compiled only when the nanoCAD symbol is False, this module holds shared routines that fill,
' edit and export Windows Forms DataGridView controls inside an AutoCAD add-in. Grids can be
' loaded from a DataTable, a dictionary, MText entities, an AutoCAD Table, clipboard text, the
' running Excel selection, delimited files or XML. Grids can be written to the clipboard, a
' temporary HTML page, Excel, Word, the command line, new MText or a new Table, or CSV, HTML and
' XML files. ActualRows is the common row count for most routines, because it leaves out the blank
' new-row placeholder. Many routines change grid settings such as row headers, multiselect or
' auto-size mode for the duration of the work and then put them back. The grid's Tag carries a
' caption that the exporters use as a title, and PromptOutput is the single command-line entry
' point that dispatches to the SendTo routines.
#If nanoCAD = False Then
Imports System
Imports System.IO
Imports System.Text
Imports System.Drawing
Imports System.Windows
Imports System.Reflection
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.Threading.Thread
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports AcadApplication = Autodesk.AutoCAD.ApplicationServices.Core.Application


''' <summary>
''' Routines keep no state between calls; everything they read or change lives on the grid passed
''' in, including the caption in Tag and the red fore colour that Paste leaves on cells it wrote.
''' </summary>
Public Module SupExtDataGrid

    ''' <summary>
    ''' Counts the actual rows in a Datagrid View accounting for the 'AllowAddUser' attribute
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ActualRows(WrkGrd As DataGridView) As Integer

        ' When AllowUserToAddRows is on, the last row is the empty placeholder for new input, so
        ' it is left out: a grid showing 5 rows with that option returns 4, and the same grid
        ' without it returns 5.
        Return CInt(IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount))
    End Function
    ''' <summary>
    ''' Clones a datagrid
    ''' </summary>
    ''' <param name="OrgGrd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone(ByVal OrgGrd As DataGridView) As DataGridView
        Dim ColObj As DataGridViewColumn
        Dim CurRow As Integer
        Dim CurCol As Integer
        Dim NewGrd As New DataGridView

        ' Only this grid option is carried over; other grid-level settings of the new grid keep
        ' their defaults.
        NewGrd.AllowUserToAddRows = OrgGrd.AllowUserToAddRows
        'Add the columns to the new datagrid
        For Each ColObj In OrgGrd.Columns
            ' Each column is cloned rather than shared, because a DataGridViewColumn can belong to
            ' only one grid at a time.
            NewGrd.Columns.Add(CType(ColObj.Clone, DataGridViewColumn))
        Next
        ' Rows.Add with a count throws when the count is below 1, so an empty source gets no rows
        ' at all.
        If ActualRows(OrgGrd) > 0 Then NewGrd.Rows.Add(ActualRows(OrgGrd))
        'populate and copy the cells
        For CurRow = 0 To ActualRows(OrgGrd) - 1
            For CurCol = 0 To OrgGrd.ColumnCount - 1
                ' Per cell, only the value and its fore and back colours are copied; fonts,
                ' alignment and other cell style settings come only from the cloned column
                ' defaults.
                NewGrd.Item(CurCol, CurRow).Value = OrgGrd.Item(CurCol, CurRow).Value
                NewGrd.Item(CurCol, CurRow).Style.ForeColor = OrgGrd.Item(CurCol, CurRow).Style.ForeColor
                NewGrd.Item(CurCol, CurRow).Style.BackColor = OrgGrd.Item(CurCol, CurRow).Style.BackColor
            Next
        Next
        Return NewGrd
    End Function
    ''' <summary>
    ''' Adds a new blank column to a datagrid
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub ColumnAdd(WrkGrd As System.Windows.Forms.DataGridView)
        Dim NewCol As String

        ' The new name is based on the current column count, zero padded to two digits: a grid
        ' with 3 columns gets header "C04" and internal name "_CC04".
        NewCol = "C" & Format(WrkGrd.ColumnCount + 1, "00")
        WrkGrd.Columns.Add("_C" & NewCol, NewCol)
        WrkGrd.Columns(WrkGrd.ColumnCount - 1).AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    End Sub
    ''' <summary>
    ''' Adds a new column to a datagrid
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <param name="ColNam"></param>
    ''' <param name="ColTyp"></param>
    ''' <param name="ColAli"></param>
    ''' <param name="ColFmt"></param>
    ''' <remarks></remarks>
    Public Function ColumnAdd(ByVal WrkGrd As DataGridView, ByVal ColNam As String, ByVal ColTyp As Type,
                              ByVal ColAli As Integer, Optional ColFmt As String = "") As Integer
        Dim ColInx As Integer
        Dim ColObj As DataGridViewColumn

        ' The name is used both as the column Name and as its header text, and the index that Add
        ' returns is handed back to the caller.
        ColInx = WrkGrd.Columns.Add(ColNam, ColNam)
        ColObj = WrkGrd.Columns(ColInx)
        ColObj.ValueType = ColTyp
        ' Alignment codes 4, 5 and 6 select middle left, middle centre and middle right; any other
        ' value leaves the column's default alignment unchanged.
        Select Case ColAli
            Case 4
                ColObj.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            Case 5
                ColObj.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Case 6
                ColObj.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        End Select
        ' A format string is applied only when IsValid accepts it, so the empty default leaves the
        ' column without a format.
        If IsValid(ColFmt) Then ColObj.DefaultCellStyle.Format = ColFmt
        Return ColInx
    End Function
    ''' <summary>
    ''' Deletes a whole column from a datagrid
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub ColumnDelete(WrkGrd As System.Windows.Forms.DataGridView)

        ' The column removed is the one holding the current cell, so CurrentCell must be set
        ' whenever columns exist.
        If WrkGrd.ColumnCount > 0 Then WrkGrd.Columns.RemoveAt(WrkGrd.CurrentCell.ColumnIndex)
    End Sub
    ''' <summary>
    ''' Inserts a new column into a datagrid
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub ColumnInsert(WrkGrd As DataGridView)
        Dim NewCol As DataGridViewColumn

        If WrkGrd.ColumnCount > 0 Then
            NewCol = New DataGridViewTextBoxColumn
            ' The column name comes from DateTimeKey and the header text is left blank; Insert at
            ' the current column index pushes that column and all to its right one place to the
            ' right.
            NewCol.Name = DateTimeKey(Nothing)
            WrkGrd.Columns.Insert(WrkGrd.CurrentCell.ColumnIndex, NewCol)
        End If
    End Sub
    ''' <summary>
    ''' Copies the content of a datagrid to the clipboard
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub Copy(ByRef WrkGrd As DataGridView)
        Dim multi As Boolean
        Dim rowsHeaderVisible As Boolean
        Dim ClpCopMod As System.Windows.Forms.DataGridViewClipboardCopyMode

        ' A grid with no real rows has nothing to copy and is left untouched.
        If ActualRows(WrkGrd) <= 0 Then Exit Sub
        multi = WrkGrd.MultiSelect
        rowsHeaderVisible = WrkGrd.RowHeadersVisible
        ClpCopMod = WrkGrd.ClipboardCopyMode
        ' Row headers are hidden and header text is forced into the copy so the clipboard gets a
        ' plain table whose first line holds the column headers.
        WrkGrd.RowHeadersVisible = False
        WrkGrd.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        ' MultiSelect must be on before SelectAll, otherwise only one cell could be selected and
        ' copied.
        WrkGrd.MultiSelect = True
        WrkGrd.SelectAll()
        Clipboard.Clear()
        Clipboard.SetDataObject(WrkGrd.GetClipboardContent)
        WrkGrd.ClipboardCopyMode = ClpCopMod
        WrkGrd.RowHeadersVisible = rowsHeaderVisible
        WrkGrd.MultiSelect = multi
        ' After the three saved settings are restored, clearing the current cell drops the focus
        ' rectangle left by the full selection.
        WrkGrd.CurrentCell = Nothing
    End Sub
    ''' <summary>
    ''' Copies a datagrid to the clipboard and delete selected cell contents
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub Cut(ByRef WrkGrd As DataGridView)
        Dim DatGrdVieCel As DataGridViewCell

        ' Unlike Copy, the selection is not widened: only the cells already selected are put on
        ' the clipboard and then blanked.
        If ActualRows(WrkGrd) <= 0 Then Exit Sub
        Clipboard.Clear()
        ' The True argument asks for the data to stay on the clipboard after this application
        ' exits.
        Clipboard.SetDataObject(WrkGrd.GetClipboardContent, True)
        For Each DatGrdVieCel In WrkGrd.SelectedCells
            ' Cells are set to an empty string, not Nothing, so the rows remain and only their
            ' contents disappear.
            DatGrdVieCel.Value = ""
        Next
    End Sub
    ''' <summary>
    ''' Loads a broken-bar delimited data file into a grid control
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <param name="FltStr"></param>
    ''' <param name="FilNam"></param>
    ''' <remarks></remarks>
    Public Sub FileLoad(ByVal WrkGrd As DataGridView, ByVal FltStr As String, Optional ByVal FilNam As String = "")
        Dim FrpStr As Integer
        Dim FrpEnd As Integer
        Dim FilStr As String
        Dim OpnDlg As OpenFileDialog

        ' The dialog is shown only when no file name was passed in; cancelling it leaves the name
        ' empty and the load below is skipped.
        If FilNam.Length = 0 Then
            FrpStr = InStrRev(FltStr, "(")
            FrpEnd = InStr(FrpStr, FltStr, ")")
            ' The pattern is the text inside the last pair of parentheses of the filter label. For
            ' "Data (*.dat)", InStrRev gives 1-based position 6 for "(" and InStr gives 12 for
            ' ")"; Substring(6, 5) on the 0-based string yields "*.dat", and the filter becomes
            ' "Data (*.dat)|*.dat".
            FilStr = FltStr.Substring(FrpStr, FrpEnd - FrpStr - 1)
            OpnDlg = New OpenFileDialog()
            OpnDlg.Filter = FltStr + "|" & FilStr
            OpnDlg.Title = "Load Data File"
            If OpnDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then FilNam = OpnDlg.FileName
        End If
        If IsValid(FilNam) AndAlso File.Exists(FilNam) Then
            ' The system default ANSI encoding is the same one FileSave writes with, so the
            ' broken-bar separator and accented text read back unchanged.
            Using SR As StreamReader = New StreamReader(FilNam, System.Text.Encoding.Default)
                Dim ColCnt As Integer
                Dim ColHdr() As String
                ' The first line holds the number of data rows, as FileSave writes it; CInt throws
                ' if that line is not numeric.
                ColCnt = CInt(SR.ReadLine)
                'Create Rows
                WrkGrd.Rows.Clear()
                ' Existing rows are cleared but columns are not, so the grid must already have
                ' columns whose Names match the header line.
                If ColCnt > 0 Then WrkGrd.Rows.Add(ColCnt)
                Dim HdrLin As String = SR.ReadLine
                ' The header line lists column Names split on the broken bar; each field of a data
                ' line is placed in the column named at the same position, and a line with more
                ' fields than the header would index past the header array.
                ColHdr = HdrLin.Split(New Char() {"¦"c})
                For j As Integer = 0 To ColCnt - 1
                    Dim RowLin As String = SR.ReadLine
                    Dim ColDat() As String = RowLin.Split(New Char() {"¦"c})
                    For i As Integer = 0 To ColDat.Length - 1
                        Dim StrVal As String
                        If IsValid(ColDat(i)) Then
                            StrVal = ColDat(i)
                            ' Numeric text without a decimal point is stored as a Long and with
                            ' one as a Double: "12" becomes 12L and "3.5" becomes 3.5. Anything
                            ' else is stored as the original string, and fields that fail IsValid
                            ' leave the cell untouched.
                            If IsNumeric(StrVal) Then
                                If Not StrVal.Contains(".") Then
                                    WrkGrd.Item(ColHdr(i), j).Value = CLng(StrVal)
                                Else
                                    WrkGrd.Item(ColHdr(i), j).Value = CDbl(StrVal)
                                End If
                            Else
                                WrkGrd.Item(ColHdr(i), j).Value = StrVal
                            End If
                        End If
                    Next
                Next
                SR.Close()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Saves a datagrid content as a broken-bar delimited data file
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <param name="FltStr"></param>
    ''' <remarks></remarks>
    Public Sub FileSave(ByVal WrkGrd As DataGridView, ByVal FltStr As String)
        Dim FrpStr As Integer
        Dim FrpEnd As Integer
        Dim FilStr As String
        Dim RowCnt As Integer
        Dim SavDlg As SaveFileDialog
        Dim SndLin As String

        ' The filter pattern is taken from the parentheses of the label in the same way as in
        ' FileLoad.
        FrpStr = InStrRev(FltStr, "(")
        FrpEnd = InStr(FrpStr, FltStr, ")")
        FilStr = FltStr.Substring(FrpStr, FrpEnd - FrpStr - 1)
        SavDlg = New SaveFileDialog()
        SavDlg.Filter = FltStr + "|" & FilStr
        SavDlg.Title = "Create Data File"
        ' With the overwrite prompt off, choosing an existing file replaces it silently, because
        ' the writer below opens with append set to False.
        SavDlg.OverwritePrompt = False
        If SavDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Same count as ActualRows, written inline; it excludes the new-row placeholder.
            RowCnt = CInt(IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount))
            Using SW As StreamWriter = New StreamWriter(SavDlg.FileName, False, System.Text.Encoding.Default)
                SndLin = ""
                ' The layout matches what FileLoad expects: a row count line, a line of column
                ' Names, then one line per row, all separated by the broken bar.
                SW.WriteLine(RowCnt.ToString)
                For i As Integer = 0 To WrkGrd.ColumnCount - 1
                    ' The separator is added only once the line already holds text, so no bar
                    ' precedes the first name.
                    SndLin &= IIf(IsValid(SndLin), "¦", "")
                    SndLin &= WrkGrd.Columns(i).Name
                Next
                SW.WriteLine(SndLin)
                For j As Integer = 0 To RowCnt - 1
                    SndLin = ""
                    For i As Integer = 0 To WrkGrd.ColumnCount - 1
                        SndLin &= IIf(i > 0, "¦", "")
                        ' Values are concatenated as they are, so a Nothing value writes an empty
                        ' field and a value containing the broken bar would add an extra field
                        ' when read back.
                        SndLin &= WrkGrd.Item(i, j).Value
                    Next
                    SW.WriteLine(SndLin)
                Next
                SW.Close()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Fills a datagrid from a datatable
    ''' </summary>
    ''' <param name="TarGrd"></param>
    ''' <param name="SrcDat"></param>
    ''' <remarks></remarks>
    Public Sub FillFromData(ByRef TarGrd As DataGridView, ByVal SrcDat As System.Data.DataTable)
        Dim DatCol As System.Data.DataColumn
        Dim CelRow As Integer
        Dim CelCol As Integer
        Dim OgnMod As DataGridViewAutoSizeColumnsMode

        ' Layout is suspended and column auto-sizing turned off while cells are filled, so the
        ' grid is not measured again for every value; both are restored at the end.
        TarGrd.SuspendLayout()
        ' The table name becomes the caption that the SendTo routines use as a title.
        TarGrd.Tag = SrcDat.TableName
        OgnMod = TarGrd.AutoSizeColumnsMode
        TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        TarGrd.Rows.Clear()
        TarGrd.Columns.Clear()
        'Add the columns to the new datagrid
        For Each DatCol In SrcDat.Columns
            ' Grid columns take the DataColumn names for both Name and header, in source order, so
            ' cell positions match by index.
            TarGrd.Columns.Add(DatCol.ColumnName, DatCol.ColumnName)
        Next
        ' Rows.Add with a count throws for 0, so an empty table yields just the columns.
        If SrcDat.Rows.Count > 0 Then
            TarGrd.Rows.Add(SrcDat.Rows.Count)
            'populate and copy the cells
            For CelRow = 0 To SrcDat.Rows.Count - 1
                For CelCol = 0 To SrcDat.Columns.Count - 1
                    ' Every value is stored as trimmed text via ToString, so numbers and dates
                    ' lose their type in the grid, unlike GridFromTable which keeps the raw
                    ' values.
                    TarGrd.Item(CelCol, CelRow).Value = SrcDat.Rows.Item(CelRow).Item(CelCol).ToString.Trim
                Next
            Next
        End If
        TarGrd.AutoSizeColumnsMode = OgnMod
        TarGrd.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Fills a datagrid from a dictionary
    ''' </summary>
    ''' <param name="TarGrd"></param>
    ''' <param name="SrcDic"></param>
    ''' <remarks></remarks>
    Public Sub FillFromDictionary(ByRef TarGrd As DataGridView, ByVal SrcDic As Generic.Dictionary(Of String, String))
        Dim OgnMod As DataGridViewAutoSizeColumnsMode
        Dim KvpEnt As System.Collections.Generic.KeyValuePair(Of String, String)

        TarGrd.SuspendLayout()
        ' The grid is reset to a fixed two-column layout without a caption, placeholder row or row
        ' headers.
        TarGrd.Tag = ""
        TarGrd.Rows.Clear()
        TarGrd.Columns.Clear()
        TarGrd.AllowUserToAddRows = False
        TarGrd.RowHeadersVisible = False
        TarGrd.Columns.Add("COL001", "Field")
        TarGrd.Columns.Add("COL002", "Value")
        OgnMod = TarGrd.AutoSizeColumnsMode
        TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        ' Rows follow the dictionary's enumeration order, each key in the Field column and its
        ' value in the Value column.
        For Each KvpEnt In SrcDic
            TarGrd.Rows.Add(KvpEnt.Key, KvpEnt.Value)
        Next
        TarGrd.AutoSizeColumnsMode = OgnMod
        ' Auto-size mode is restored before a one-time resize, so both columns fit the text just
        ' added.
        TarGrd.AutoResizeColumns()
        TarGrd.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Loads the excel copied content to a datagrid
    ''' </summary>
    ''' <param name="TarGrd"></param>
    ''' <remarks></remarks>
    Public Sub FillFromExcel(ByRef TarGrd As DataGridView)
        Dim XlsApp As Object

        Try
            ' GetObject with an empty path attaches only to an Excel instance that is already
            ' running; if none is, or anything later fails, the exception is swallowed and the
            ' grid stays unchanged.
            XlsApp = GetObject(, "Excel.Application")
            XlsApp.Selection.Copy()
            ' Excel's current selection is copied to the clipboard and then laid out by Paste
            ' starting at the grid's current cell, so the grid must already be where the data
            ' should land.
            Paste(TarGrd)
            XlsApp = Nothing
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Fills a datagrid from a list of mtext objects
    ''' </summary>
    ''' <param name="TarGrd"></param>
    ''' <param name="MtxLst"></param>
    ''' <param name="HasHdr"></param>
    ''' <remarks></remarks>
    Public Sub FillFromMtext(ByRef TarGrd As DataGridView, ByVal MtxLst As List(Of MText), ByVal HasHdr As Boolean)
        Dim MaxCol As Integer
        Dim SclYdb As List(Of Double)
        Dim SclObj As Double
        Dim MtxObj As MText
        Dim CurCol As Integer
        Dim CmpObj As Double
        Dim MtxAux As MText
        Dim CmpAux As Double
        Dim StrCol As String
        Dim ColPnt As Integer
        Dim AuxDic As SortedDictionary(Of Double, String)
        Dim MtxItr As MText
        Dim DicItr As KeyValuePair(Of Double, String)
        Dim DicInx As Integer
        Dim NewRow As Integer
        Dim OgnMod As DataGridViewAutoSizeColumnsMode

        ' A Nothing Tag is replaced by an empty string so later code can treat it as text.
        TarGrd.Tag = IIf(TarGrd.Tag Is Nothing, "", TarGrd.Tag)
        SclYdb = New List(Of Double)
        For Each MtxObj In MtxLst
            ' Rows are found by Y rounded to one decimal, so texts whose baselines differ only
            ' slightly share a row: 10.04 and 9.96 both round to 10.0.
            SclObj = Math.Round(MtxObj.Location.Y, 1)
            If Not SclYdb.Contains(SclObj) Then SclYdb.Add(SclObj)
        Next
        ' Sorting and then reversing puts the rows in descending Y, so the topmost text line in
        ' the drawing becomes the first grid row.
        SclYdb.Sort()
        SclYdb.Reverse()
        MaxCol = 0
        ' The number of columns is the largest count of texts sharing one rounded Y. For texts at
        ' Y 20.0 (two of them) and 10.0 (one), MaxCol is 2, and the shorter row leaves its second
        ' cell empty.
        For Each CmpObj In SclYdb
            CurCol = 0
            For Each MtxAux In MtxLst
                CmpAux = Math.Round(MtxAux.Location.Y, 1)
                If CmpAux.Equals(CmpObj) Then CurCol += 1
            Next
            MaxCol = Math.Max(MaxCol, CurCol)
        Next
        TarGrd.SuspendLayout()
        OgnMod = TarGrd.AutoSizeColumnsMode
        TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        TarGrd.Rows.Clear()
        TarGrd.Columns.Clear()
        ' Columns are named and titled COL001, COL002 and so on; header texts may overwrite the
        ' titles below.
        For ColPnt = 1 To MaxCol
            StrCol = "COL" & ColPnt.ToString("000")
            TarGrd.Columns.Add(StrCol, StrCol)
        Next
        For Each SclObj In SclYdb
            ' Within a row, the sorted dictionary orders cells by exact X from left to right; two
            ' texts with the same X on one row make Add throw.
            AuxDic = New SortedDictionary(Of Double, String)
            For Each MtxItr In MtxLst
                If Math.Round(MtxItr.Location.Y, 1) = SclObj Then AuxDic.Add(MtxItr.Location.X, MtxItr.Text)
            Next
            If AuxDic.Count > 0 Then
                ' With a header requested, the first non-empty row sets the column header texts
                ' instead of becoming a data row; columns beyond that row's count keep their
                ' COLnnn titles.
                If HasHdr And ActualRows(TarGrd) = 0 Then
                    DicInx = 0
                    For Each DicItr In AuxDic
                        TarGrd.Columns(DicInx).HeaderText = DicItr.Value
                        DicInx += 1
                    Next
                    ' The flag is cleared so that only the first text line is taken as a header.
                    HasHdr = False
                Else
                    NewRow = TarGrd.Rows.Add()
                    DicInx = 0
                    For Each DicItr In AuxDic
                        TarGrd.Item(DicInx, NewRow).Value = DicItr.Value
                        DicInx += 1
                    Next
                End If
            End If
        Next
        TarGrd.AutoSizeColumnsMode = OgnMod
        TarGrd.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Fills a datagrid from a table object
    ''' </summary>
    ''' <param name="TarGrd"></param>
    ''' <param name="SrcTbl"></param>
    ''' <remarks></remarks>
    Public Sub FillFromTable(ByRef TarGrd As DataGridView, ByVal SrcTbl As Table)
        Dim ColNum As Integer
        Dim IniRow As Integer
        Dim RowNum As Integer
        Dim CurRow As Integer
        Dim CurCol As Integer
        Dim HdrVal As String
        Dim OgnMod As DataGridViewAutoSizeColumnsMode
        Dim BlkRcd As BlockTableRecord
        Dim BlkTrf As TableStyle

        ' ObjectId.GetObject works through the top transaction, so the caller must already have a
        ' transaction open on the table's database.
        BlkTrf = SrcTbl.TableStyle.GetObject(OpenMode.ForRead)
        'Grid Properties
        OgnMod = TarGrd.AutoSizeColumnsMode
        TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        TarGrd.SuspendLayout()
        TarGrd.Rows.Clear()
        TarGrd.Columns.Clear()
        'Read the row and column count
        RowNum = SrcTbl.Rows.Count
        ColNum = SrcTbl.Columns.Count
        IniRow = 0
        TarGrd.Tag = ""
        ' When the table style shows a title, cell (0,0) becomes the grid caption and header or
        ' data reading starts one row lower.
        If BlkTrf.IsTitleSuppressed = False Then
            TarGrd.Tag = SrcTbl.Cells(0, 0).GetTextString(FormatOption.IgnoreMtextFormat)
            IniRow = 1
        End If
        If BlkTrf.IsHeaderSuppressed = False Then
            For CurCol = 0 To ColNum - 1
                HdrVal = SrcTbl.Cells(IniRow, CurCol).GetTextString(FormatOption.IgnoreMtextFormat)
                ' Line breaks are normalised: LF and CR become "|", doubled bars collapse, and
                ' every bar becomes LF, so "A" CR LF "B" ends up as "A" LF "B". A literal bar in a
                ' header is also turned into a line break.
                HdrVal = ReplaceAll(ReplaceAll(HdrVal, vbLf, "|"), vbCr, "|")
                HdrVal = ReplaceAll(ReplaceAll(HdrVal, "||", "|"), "|", vbLf)
                TarGrd.Columns.Add("COL" & CurCol.ToString("000"), HdrVal)
            Next
            ' When a header row is shown, data starts after it: with title and header both shown,
            ' the first data row is table row 2.
            IniRow += 1
        Else
            For CurCol = 0 To ColNum - 1
                TarGrd.Columns.Add("_C" & Format(CurCol, "00"), "C" & Format(CurCol, "00"))
            Next
        End If
        ' One grid row is created per table row from the first data row on; RowNum - IniRow must
        ' be at least 1 for this Add to succeed.
        TarGrd.Rows.Add(RowNum - IniRow)
        For CurRow = IniRow To RowNum - 1
            For CurCol = 0 To ColNum - 1
                'Fill cell
                TarGrd.Item(CurCol, CurRow - IniRow).Value = SrcTbl.Cells(CurRow, CurCol).GetTextString(FormatOption.IgnoreMtextFormat)
                'Fill block in cell
                If SupExtStrings.IsInvalid(TarGrd.Item(CurCol, CurRow - IniRow).Value.ToString) Then
                    ' A cell with no text but a valid block record id shows the block's preview
                    ' icon as an image value when the block has one.
                    If SrcTbl.Cells(CurRow, CurCol).BlockTableRecordId.IsValid Then
                        BlkRcd = SrcTbl.Cells(CurRow, CurCol).BlockTableRecordId.GetObject(OpenMode.ForRead)
                        If BlkRcd.HasPreviewIcon Then
                            TarGrd.Item(CurCol, CurRow - IniRow).Value = BlkRcd.PreviewIcon
                        End If
                    End If
                End If
                ' Table cell alignments map one to one onto grid alignments; an unmatched value
                ' leaves the grid cell at its default.
                Select Case SrcTbl.Cells(CurRow, CurCol).Alignment
                    Case CellAlignment.BottomCenter
                        TarGrd.Item(CurCol, CurRow - IniRow).Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    Case CellAlignment.BottomLeft
                        TarGrd.Item(CurCol, CurRow - IniRow).Style.Alignment = DataGridViewContentAlignment.BottomLeft
                    Case CellAlignment.BottomRight
                        TarGrd.Item(CurCol, CurRow - IniRow).Style.Alignment = DataGridViewContentAlignment.BottomRight
                    Case CellAlignment.MiddleLeft
                        TarGrd.Item(CurCol, CurRow - IniRow).Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                    Case CellAlignment.MiddleCenter
                        TarGrd.Item(CurCol, CurRow - IniRow).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case CellAlignment.MiddleRight
                        TarGrd.Item(CurCol, CurRow - IniRow).Style.Alignment = DataGridViewContentAlignment.MiddleRight
                    Case CellAlignment.TopLeft
                        TarGrd.Item(CurCol, CurRow - IniRow).Style.Alignment = DataGridViewContentAlignment.TopLeft
                    Case CellAlignment.TopCenter
                        TarGrd.Item(CurCol, CurRow - IniRow).Style.Alignment = DataGridViewContentAlignment.TopCenter
                    Case CellAlignment.TopRight
                        TarGrd.Item(CurCol, CurRow - IniRow).Style.Alignment = DataGridViewContentAlignment.TopRight
                End Select
            Next
        Next
        TarGrd.ResumeLayout()
        TarGrd.AutoSizeColumnsMode = OgnMod
        TarGrd.AutoResizeColumns()
    End Sub
    ''' <summary>
    ''' Moves a group or a single row down one position
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub MoveRowsDown(ByRef WrkGrd As DataGridView)
        Dim CurRow As Integer
        Dim RowObj As DataGridViewRow
        Dim RowInx As List(Of Integer)
        Dim RowRng As Integer
        Dim SlcInx As List(Of Integer)
        Dim SlcRow As DataGridViewRow
        Dim SlcVal As Integer
        Dim RowVal As Integer

        ' Nothing is done without a current cell, since both branches below rely on one.
        If WrkGrd.CurrentCell Is Nothing Then Exit Sub
        If WrkGrd.SelectedRows.Count = 0 Then
            ' With no whole rows selected, the current row moves down one place; the last real row
            ' cannot move, so the placeholder always stays last.
            If WrkGrd.CurrentCell.RowIndex >= ActualRows(WrkGrd) - 1 Then Exit Sub
            CurRow = WrkGrd.CurrentCell.RowIndex
            RowObj = WrkGrd.Rows(CurRow)
            WrkGrd.Rows.Remove(RowObj)
            WrkGrd.Rows.Insert(CurRow + 1, RowObj)
            ' The current cell follows the moved row into its new position.
            WrkGrd.CurrentCell = WrkGrd.Item(WrkGrd.CurrentCell.ColumnIndex, WrkGrd.CurrentCell.RowIndex + 1)
        Else

            'Retrieve bottom limit
            RowRng = CInt(IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount))
            'Read the selected rows in reverse order
            SlcInx = New List(Of Integer)
            RowInx = New List(Of Integer)
            ' Selected rows at or beyond the real-row limit, such as the placeholder, are ignored.
            For Each SlcRow In WrkGrd.SelectedRows
                If SlcRow.Index < RowRng Then SlcInx.Add(SlcRow.Index)
            Next
            If SlcInx.Count > 0 Then
                SlcInx.Sort()
                ' Rows are moved from the bottom up, so moving one never shifts the index of a row
                ' still waiting to move. For selected rows 2 and 3, row 3 goes to 4 first, then
                ' row 2 goes to 3.
                SlcInx.Reverse()
                ' If the lowest selected row is already the last real row, the block does not move
                ' at all, keeping the selected rows together.
                If SlcInx(0) < RowRng - 1 Then
                    For Each SlcVal In SlcInx
                        RowObj = WrkGrd.Rows(SlcVal)
                        WrkGrd.Rows.Remove(WrkGrd.Rows.Item(SlcVal))
                        WrkGrd.Rows.Insert(SlcVal + 1, RowObj)
                        ' RowInx collects each moved row's new index so the selection can be
                        ' rebuilt after Remove and Insert have cleared it.
                        RowInx.Add(RowObj.Index)
                    Next
                    ' The current cell is cleared first so that setting it again at the end does
                    ' not reduce the restored multi-row selection.
                    WrkGrd.CurrentCell = Nothing
                    For Each RowVal In RowInx
                        WrkGrd.Rows(RowVal).Selected = True
                    Next
                    WrkGrd.CurrentCell = WrkGrd.Item(0, RowInx(0))
                End If
                ' If the lowest moved row now falls below the visible area, the grid scrolls down
                ' one row to keep it in view.
                If SlcInx(0) + 1 > WrkGrd.FirstDisplayedScrollingRowIndex + WrkGrd.DisplayedRowCount(False) - 1 Then
                    WrkGrd.FirstDisplayedScrollingRowIndex += 1
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Moves a group or a single row down to the bottom of the list
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub MoveRowsToBottom(ByRef WrkGrd As DataGridView)
        Dim CurRow As Integer
        Dim RowObj As DataGridViewRow

        If WrkGrd.CurrentCell Is Nothing Then Exit Sub
        ' Only the first selected row is moved, and the last row of the grid cannot move; at least
        ' one row must be selected or SelectedRows(0) throws.
        If WrkGrd.SelectedRows(0).Index >= WrkGrd.RowCount - 1 Then Exit Sub
        CurRow = WrkGrd.SelectedRows(0).Index
        RowObj = WrkGrd.SelectedRows(0)
        WrkGrd.Rows.Remove(RowObj)
        SupGenSystem.DoEvents()
        ' After the Remove, ActualRows counts one row fewer, so inserting at that index places the
        ' row just above the placeholder: with 5 real rows, removing row 1 leaves 4, and the row
        ' goes back in at index 4.
        WrkGrd.Rows.Insert(ActualRows(WrkGrd), RowObj)
        SupGenSystem.DoEvents()
        ' The moved row is reselected in its new last real position.
        WrkGrd.Rows(ActualRows(WrkGrd) - 1).Selected = True
    End Sub
    ''' <summary>
    ''' Moves a group or a single row to the top of the list
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub MoveRowsToTop(ByRef WrkGrd As DataGridView)
        Dim CurRow As Integer
        Dim RowObj As DataGridViewRow

        If WrkGrd.CurrentCell Is Nothing Then Exit Sub
        ' Only the first selected row moves, and a row already at index 0 stays where it is.
        If WrkGrd.SelectedRows(0).Index <= 0 Then Exit Sub
        CurRow = WrkGrd.SelectedRows(0).Index
        RowObj = WrkGrd.SelectedRows(0)
        WrkGrd.Rows.Remove(RowObj)
        ' Inserting at index 0 makes the row the first one, and it is selected again because
        ' Remove cleared its selection.
        WrkGrd.Rows.Insert(0, RowObj)
        WrkGrd.Rows(0).Selected = True
    End Sub
    ''' <summary>
    ''' Moves a group or a single row up one position
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub MoveRowsUp(ByRef WrkGrd As DataGridView)
        Dim CurRow As Integer
        Dim RowObj As DataGridViewRow
        Dim RowInx As List(Of Integer)
        Dim SlcInx As List(Of Integer)
        Dim SlcRow As DataGridViewRow
        Dim SlcVal As Integer
        Dim RowVal As Integer

        If WrkGrd.CurrentCell Is Nothing Then Exit Sub

        If WrkGrd.SelectedRows.Count = 0 Then
            ' With no whole rows selected, the current row swaps with the one above; row 0 cannot
            ' move.
            If WrkGrd.CurrentCell.RowIndex <= 0 Then Exit Sub
            CurRow = WrkGrd.CurrentCell.RowIndex
            RowObj = WrkGrd.Rows(CurRow)
            WrkGrd.Rows.Remove(RowObj)
            WrkGrd.Rows.Insert(CurRow - 1, RowObj)
            WrkGrd.CurrentCell = WrkGrd.Item(WrkGrd.CurrentCell.ColumnIndex, WrkGrd.CurrentCell.RowIndex - 2)
        Else
            SlcInx = New List(Of Integer)
            RowInx = New List(Of Integer)
            For Each SlcRow In WrkGrd.SelectedRows
                ' Indexes of -1 are skipped, so only rows that belong to the grid are collected.
                If SlcRow.Index > -1 Then SlcInx.Add(SlcRow.Index)
            Next
            If SlcInx.Count > 0 Then
                ' Ascending order moves the top row first, so no later move shifts an index still
                ' to be processed: rows 2 and 3 become 1 and 2.
                SlcInx.Sort()
                ' When the top selected row is already row 0 the block stays put, keeping the
                ' selected rows together.
                If SlcInx(0) > 0 Then
                    For Each SlcVal In SlcInx
                        RowObj = WrkGrd.Rows(SlcVal)
                        WrkGrd.Rows.Remove(WrkGrd.Rows.Item(SlcVal))
                        ' The new indexes are kept so the selection and the current cell can be
                        ' rebuilt after the moves.
                        WrkGrd.Rows.Insert(SlcVal - 1, RowObj)
                        RowInx.Add(RowObj.Index)
                    Next
                    WrkGrd.CurrentCell = Nothing
                    For Each RowVal In RowInx
                        WrkGrd.Rows(RowVal).Selected = True
                    Next
                    WrkGrd.CurrentCell = WrkGrd.Item(0, RowInx(0))
                End If
                ' When the top moved row rises above the first displayed row, the grid scrolls up
                ' one row, but never past the top.
                If SlcInx(0) - 1 < WrkGrd.FirstDisplayedScrollingRowIndex Then
                    If WrkGrd.FirstDisplayedScrollingRowIndex > 0 Then WrkGrd.FirstDisplayedScrollingRowIndex -= 1
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Paste the clipboard content to the current datagrid location 
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Paste(ByRef WrkGrd As DataGridView) As Integer
        Dim CbdStr As String
        Dim CopStr() As String
        Dim ColMax As Integer
        Dim ColSln As Integer
        Dim RowSln As Integer
        Dim RowTot As Integer
        Dim ColInd As Integer
        Dim RowInd As Integer
        Dim ColAct As Integer
        Dim RowAct As Integer
        Dim ColCon As Integer = 0
        Dim ColStr() As String

        ' Only text on the clipboard is handled; otherwise nothing is written and the function
        ' returns 0.
        If My.Computer.Clipboard.ContainsText Then
            ' Pasting into a grid with rows but no current cell starts at the top-left cell.
            If WrkGrd.CurrentCell Is Nothing And WrkGrd.RowCount > 0 Then WrkGrd.CurrentCell = WrkGrd.Rows(0).Cells(0)
            'Grid Sizing
            CbdStr = My.Computer.Clipboard.GetText
            ' Tabular clipboard text ends with a line break, which is dropped so no empty extra
            ' row is counted.
            If CbdStr.EndsWith(vbCrLf) Then CbdStr = CbdStr.Substring(0, CbdStr.Length - 2)
            ' Lines are split on CR alone, so each line after the first still starts with an LF;
            ' that LF is stripped from the first field of each line during filling.
            CopStr = CbdStr.Split(New Char() {ControlChars.Cr})
            RowTot = CopStr.Length
            ColMax = 0
            ' The paste width is the longest line measured in tab-separated fields, so ragged
            ' lines still fit.
            For RowInd = 0 To RowTot - 1
                ColStr = CopStr(RowInd).Split(New Char() {ControlChars.Tab})
                ColMax = Math.Max(ColMax, ColStr.Length)
            Next
            'Add rows as needed
            If WrkGrd.RowCount > 0 Then
                RowAct = WrkGrd.CurrentCell.RowIndex
                ' RowSln is how many rows are missing below the current row. With 5 grid rows,
                ' current row 3 and 4 pasted lines, 4 - (5 - 3) = 2 rows are added; a negative
                ' result means enough rows exist.
                RowSln = RowTot - (WrkGrd.RowCount - WrkGrd.CurrentCell.RowIndex)
            Else
                RowSln = RowTot
            End If

            'Add columns as needed
            If WrkGrd.ColumnCount > 0 Then
                ' Columns are counted the same way from the current column: 3 pasted fields at
                ' column 2 of a 4-column grid need 3 - (4 - 2) = 1 new column.
                ColSln = ColMax - (WrkGrd.ColumnCount - WrkGrd.CurrentCell.ColumnIndex)
                ColAct = WrkGrd.CurrentCell.ColumnIndex
            Else
                ColSln = ColMax
            End If
            ' Any open cell edit is committed first so that it does not overwrite the pasted
            ' values.
            WrkGrd.EndEdit()
            WrkGrd.SuspendLayout()
            'Add the missing columns and rows
            If ColSln > 0 Then
                For ColInd = 1 To ColSln
                    ' New columns get a name from DateTimeKey and a blank header.
                    WrkGrd.Columns.Add(DateTimeKey(Nothing), "")
                Next
            End If
            'Add the need rows
            If RowSln > 0 Then
                WrkGrd.Rows.Add(RowSln)
                ' The row count used above treats the placeholder row as usable space, so one more
                ' row is added when the placeholder exists.
                If WrkGrd.AllowUserToAddRows Then WrkGrd.Rows.Add()
            End If
            'Fill rows and columns
            For RowInd = 0 To RowTot - 1
                ColStr = CopStr(RowInd).Split(New Char() {ControlChars.Tab})
                For ColInd = 0 To ColStr.Length - 1
                    If ColStr(ColInd).StartsWith(vbLf) Then ColStr(ColInd) = ColStr(ColInd).Substring(1)
                    ' A field wrapped in double quotes is unwrapped once: "x y" with its quotes
                    ' becomes x y.
                    If ColStr(ColInd).StartsWith("""") And ColStr(ColInd).EndsWith("""") Then
                        ColStr(ColInd) = ColStr(ColInd).Substring(1, ColStr(ColInd).Length - 2)
                    End If
                    WrkGrd.Item(ColAct + ColInd, RowAct + RowInd).Value = ColStr(ColInd)
                    ' Pasted cells are marked red; RowHasRed later finds rows containing them by
                    ' this colour.
                    WrkGrd.Item(ColAct + ColInd, RowAct + RowInd).Style.ForeColor = Color.Red
                    ColCon += 1
                Next
            Next
            WrkGrd.ResumeLayout()
            WrkGrd.Refresh()
        End If
        ' The return value is the number of cells written, counted over all lines.
        Return ColCon
    End Function
    ''' <summary>
    ''' Prompts the user for the output of the datagrid content
    ''' </summary>
    ''' <param name="PrcGrd"></param>
    ''' <remarks></remarks>
    Public Sub PromptOutput(ByVal PrcGrd As DataGridView)
        Dim PkwOpt As PromptKeywordOptions
        Dim PkwRes As PromptResult

        ' The keywords are offered on the command line, and the one last chosen is kept in the
        ' registry under TblOut and reused as the default, starting with List.
        PkwOpt = New PromptKeywordOptions(vbCrLf & "DS> Output")
        PkwOpt.Keywords.Add("Browser")
        PkwOpt.Keywords.Add("Copy")
        PkwOpt.Keywords.Add("Excel")
        PkwOpt.Keywords.Add("List")
        PkwOpt.Keywords.Add("Mtext")
        PkwOpt.Keywords.Add("Save")
        PkwOpt.Keywords.Add("Table")
        PkwOpt.Keywords.Add("Word")
        PkwOpt.Keywords.Add("None")
        PkwOpt.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "TblOut", "List"))
        PkwOpt.AllowNone = True
        PkwRes = ActEdt.GetKeywords(PkwOpt)
        ' Both the OK and Keyword statuses are taken as a choice; any other result, such as a
        ' cancel, does nothing.
        If PkwRes.Status = PromptStatus.OK Or PkwRes.Status = PromptStatus.Keyword Then
            SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "TblOut", PkwRes.StringResult)
            ' The choice is saved before it is acted on. None is saved as well but matches no
            ' case, so it produces no output.
            Select Case PkwRes.StringResult.ToUpper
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
    ''' <summary>
    ''' Reverse all datagrid rows
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub Reverse(ByRef WrkGrd As DataGridView)
        Dim RowNdx As Integer

        ' A temporary column numbers each row with an eight-digit zero-padded string, so a text
        ' sort follows row order: "00000009" sorts before "00000010", while unpadded "9" would
        ' sort after "10".
        WrkGrd.Columns.Add("_TEMPSORT", "")
        For RowNdx = 0 To WrkGrd.RowCount - 1
            WrkGrd.Item("_TEMPSORT", RowNdx).Value = Format(RowNdx, "00000000")
        Next
        ' Sorting that column in descending order reverses the rows.
        WrkGrd.Sort(WrkGrd.Columns("_TEMPSORT"), System.ComponentModel.ListSortDirection.Descending)
        ' The temporary column was added last, so removing the last column takes it away again.
        WrkGrd.Columns.RemoveAt(WrkGrd.ColumnCount - 1)
    End Sub
    ''' <summary>
    ''' Appends a new row to the end of a datagrid
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub RowAdd(ByRef WrkGrd As System.Windows.Forms.DataGridView)

        ' A row is added at the end, the grid scrolls so the last row is the first one displayed,
        ' and editing starts on the current cell.
        WrkGrd.Rows.Add()
        WrkGrd.FirstDisplayedScrollingRowIndex = WrkGrd.RowCount - 1
        ' Passing False to BeginEdit starts editing without selecting all of the cell's text.
        WrkGrd.BeginEdit(False)
    End Sub
    ''' <summary>
    ''' Deletes the current row from a datagrid
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub RowDelete(ByRef WrkGrd As System.Windows.Forms.DataGridView)
        Dim SlcRow As DataGridViewRow

        If ActualRows(WrkGrd) <= 0 Then Exit Sub
        ' When every row is selected the grid is cleared in one step instead of row by row.
        If WrkGrd.SelectedRows.Count = WrkGrd.Rows.Count Then
            'All rows are selected
            WrkGrd.Rows.Clear()
        Else
            ' With no whole rows selected, the row of the current cell is deleted, so a current
            ' cell is needed here.
            If WrkGrd.SelectedRows.Count = 0 Then
                WrkGrd.Rows.RemoveAt(WrkGrd.CurrentCell.RowIndex)
            Else
                'Delete the selected rows
                For Each SlcRow In WrkGrd.SelectedRows
                    ' Each selected row is removed in turn.
                    WrkGrd.Rows.Remove(SlcRow)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Retrieve if a datagrid row has at least one red cell
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <param name="RowInd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RowHasRed(ByVal WrkGrd As DataGridView, ByVal RowInd As Integer) As Boolean
        Dim RedLin As Boolean
        Dim RowCol As Integer

        RedLin = False
        For RowCol = 0 To WrkGrd.ColumnCount - 1
            ' Color equality in .NET also compares the known-colour name, so only cells set to
            ' Color.Red itself, as Paste does, are found; the first match ends the scan.
            If WrkGrd.Item(RowCol, RowInd).Style.ForeColor = Color.Red Then
                RedLin = True
                Exit For
            End If
        Next
        Return RedLin
    End Function
    ''' <summary>
    ''' Inserts a new row before the selected one in the datagrid
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub RowInsert(ByRef WrkGrd As DataGridView)

        If ActualRows(WrkGrd) > 0 Then
            WrkGrd.Rows.Insert(WrkGrd.CurrentCell.RowIndex)
        End If
    End Sub
    ''' <summary>
    ''' Retrieve the list of row ids selected
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Selected(ByVal WrkGrd As DataGridView) As List(Of Integer)
        Dim SlcCnt As Integer
        Dim SlcIdx As Integer
        Dim SlcLst As List(Of Integer)

        SlcLst = New List(Of Integer)
        ' Selected cells are counted and each one's row index is collected once, so cells in rows
        ' 3, 3 and 1 give [3, 1] in the order SelectedCells returns, without sorting.
        SlcCnt = WrkGrd.GetCellCount(DataGridViewElementStates.Selected)
        If SlcCnt > 0 Then
            For SlcIdx = 0 To SlcCnt - 1
                If Not SlcLst.Contains(WrkGrd.SelectedCells(SlcIdx).RowIndex) Then
                    SlcLst.Add(WrkGrd.SelectedCells(SlcIdx).RowIndex)
                End If
            Next
        End If
        Return SlcLst
    End Function
    ''' <summary>
    ''' Generates and open a web page from the datagrid
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub SendToBrowser(ByVal WrkGrd As DataGridView)
        Dim HtmFil As String
        Dim StrHtm As String
        Dim HiddenRowHeaders As Boolean

        If ActualRows(WrkGrd) <= 0 Then Exit Sub
        ' The row-header setting is saved and turned off so GridToHtml leaves out the row-header
        ' column; it is restored after the page is written.
        HiddenRowHeaders = WrkGrd.RowHeadersVisible
        WrkGrd.RowHeadersVisible = False
        ' A missing caption becomes an empty string so the title and heading can treat Tag as
        ' text.
        WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
        StrHtm = "<html>"
        StrHtm += "<head><title>" & WrkGrd.Tag.ToString.Replace(vbCrLf, "") & "</title></head>"
        StrHtm += "<body 'align='center' " & "style='font-family: " & WrkGrd.DefaultCellStyle.Font.Name & "; font-size: " & WrkGrd.DefaultCellStyle.Font.Size.ToString & "pt;'>"
        StrHtm += "<div align='center'>"
        If IsValid(WrkGrd.Tag.ToString) Then StrHtm += "<b>" & WrkGrd.Tag.ToString.Replace(vbCrLf, "<br>") & "</b><br>"
        ' The page heading shows the caption, the active drawing name from DwgFull and the current
        ' long date and time above the table.
        StrHtm += "<b>" & DwgFull(ActEdt) & "</b><br>"
        StrHtm += Format(Now, "Long Date") & "  " & Format(Now, "Long Time") & "<br>"
        StrHtm += "<br>"
        StrHtm += GridToHtml(WrkGrd)
        StrHtm += "</div></body></html>"
        ' The page is always written to the same file in the temporary folder, replacing the
        ' previous one each time.
        HtmFil = System.IO.Path.GetTempPath & "default.htm"
        Using HtmStm As System.IO.StreamWriter = New System.IO.StreamWriter(HtmFil, False, System.Text.Encoding.Default)
            HtmStm.Write(StrHtm)
            HtmStm.Close()
        End Using
        WrkGrd.RowHeadersVisible = HiddenRowHeaders
        ' Process.Start opens the file with whatever program the system associates with .htm
        ' files.
        Process.Start(HtmFil)
    End Sub
    ''' <summary>
    ''' Sends the data grid contents to the clipboard
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub SendToClipboard(ByVal WrkGrd As DataGridView)
        Dim DatObj As DataObject
        Dim LstRow As Integer
        Dim HdrSte As Boolean
        Dim RowSte As Boolean
        Dim TstVal As Object

        If ActualRows(WrkGrd) <= 0 Then Exit Sub
        WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
        'Copy the datagrid to the clipboard
        RowSte = WrkGrd.MultiSelect
        HdrSte = WrkGrd.RowHeadersVisible
        ' The selection mode is read here, but only row headers and multiselect are put back at
        ' the end.
        TstVal = WrkGrd.SelectionMode
        WrkGrd.RowHeadersVisible = False
        WrkGrd.MultiSelect = True
        WrkGrd.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        WrkGrd.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        ' LstRow is the index of the last real row: with the placeholder it is RowCount - 2,
        ' without it RowCount - 1.
        LstRow = IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 2, WrkGrd.RowCount - 1)
        For RowNdx As Integer = 0 To LstRow
            WrkGrd.Rows(RowNdx).Selected = True
        Next
        ' With whole rows selected and header text always included, the clipboard receives the
        ' headers followed by every real row, without row headers.
        DatObj = WrkGrd.GetClipboardContent()
        ' True asks for the data to stay on the clipboard after this application exits;
        ' SendToExcel and SendToWord paste from it.
        Clipboard.SetDataObject(DatObj, True)
        WrkGrd.RowHeadersVisible = HdrSte
        WrkGrd.MultiSelect = RowSte
        WrkGrd.ClearSelection()
    End Sub
    ''' <summary>
    ''' Send a datagrid to the Excel spreadsheet
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub SendToExcel(ByVal WrkGrd As DataGridView, Optional HiQual As Boolean = False)
        Dim CcolAct As Integer
        Dim RowAct As Integer
        Dim ColAct As Integer
        Dim ColPnt As Integer
        Dim ColVis As Integer
        Dim LstRow As Integer
        Dim RowInd As Integer
        Dim ColInd As Integer
        Dim FntNam As String
        Dim FntSiz As Integer
        Dim ColFor As Color
        Dim XlsAux As Object
        Dim InsCnt As Boolean

        If ActualRows(WrkGrd) <= 0 Then Exit Sub
        WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
        InsCnt = False
        ' With On Error Resume Next, GetObject failing to find a running Excel leaves Err set
        ' instead of throwing, and every later error in this routine is also passed over.
        On Error Resume Next
        XlsAux = GetObject(, "Excel.Application")
        If Err.Number = 0 Then
            InsCnt = True
        Else
            ' If no Excel is running, a new visible instance is started with a new workbook, so
            ' InsCnt ends up True on both paths.
            XlsAux = CreateObject("Excel.Application")
            XlsAux.Application.Visible = True
            XlsAux.Workbooks.Add()
            InsCnt = True
        End If
        Err.Clear()
        If InsCnt Then
            If HiQual Then
                'Set EXCEL properties
                XlsAux.Calculation = -4135
                ' Screen updates, interaction and alerts are switched off, and Calculation set,
                ' for the duration of the cell-by-cell writing; the block after the loop restores
                ' all four.
                XlsAux.ScreenUpdating = False
                XlsAux.Interactive = False
                XlsAux.DisplayAlerts = False
                'Gather Font info
                FntNam = WrkGrd.DefaultCellStyle.Font.Name
                FntSiz = CInt(WrkGrd.DefaultCellStyle.Font.Size)
                ' Output begins at the row and column of Excel's current selection, with headers
                ' on that row and data below it.
                RowAct = XlsAux.Selection.Row
                CcolAct = XlsAux.Selection.Column
                For ColAct = 0 To WrkGrd.ColumnCount - 1
                    If WrkGrd.Columns(ColAct).Visible Then
                        XlsAux.Cells(RowAct, CcolAct + ColPnt).Activate()
                        XlsAux.ActiveCell.WrapText = False
                        XlsAux.ActiveCell.HorizontalAlignment = -4108
                        XlsAux.ActiveCell.NumberFormat = "@"
                        XlsAux.ActiveCell.Value = WrkGrd.Columns(ColAct).HeaderText
                        ' Each visible column's header is written as bold text, and the Excel
                        ' column width is the grid column width times 0.15: a 100-pixel column
                        ' becomes 15.
                        XlsAux.ActiveCell.ColumnWidth = WrkGrd.Columns(ColAct).Width * 0.15
                        XlsAux.ActiveCell.Font.Name = FntNam
                        XlsAux.ActiveCell.Font.Size = FntSiz
                        XlsAux.ActiveCell.Font.Bold = True
                        ColPnt += 1
                    End If
                Next
                ' ColVis is the row offset from the header row; it starts at 1 here and grows by
                ' one for each visible grid row written, so hidden rows leave no gaps.
                ColVis += 1
                'Gather data and dimension the progress bar
                LstRow = CInt(IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount))
                ProgressInit(ActEdt, "Processing: ", LstRow)
                For RowInd = 0 To LstRow - 1
                    If WrkGrd.Rows(RowInd).Visible Then
                        ColPnt = 0
                        For ColInd = 0 To WrkGrd.ColumnCount - 1
                            If WrkGrd.Columns(ColInd).Visible Then
                                XlsAux.Cells(RowAct + ColVis, CcolAct + ColPnt).Activate()
                                XlsAux.ActiveCell.Font.Name = FntNam
                                XlsAux.ActiveCell.Font.Size = FntSiz
                                If WrkGrd.Columns(ColInd).CellType IsNot GetType(DataGridViewImageCell) Then
                                    ColFor = WrkGrd.Item(ColInd, RowInd).Style.ForeColor
                                    ' A colour is sent only when the cell fore colour is not
                                    ' black, so black text keeps Excel's default colour; RGB packs
                                    ' the three parts into the integer Excel expects.
                                    If ColFor.R <> 0 OrElse ColFor.G <> 0 OrElse ColFor.B <> 0 Then
                                        XlsAux.ActiveCell.Font.Color = RGB(ColFor.R, ColFor.G, ColFor.B)
                                    End If
                                    If WrkGrd.Columns(ColInd).DefaultCellStyle.Font IsNot Nothing Then
                                        If WrkGrd.Columns(ColInd).DefaultCellStyle.Font.Name <> FntNam Then
                                            XlsAux.ActiveCell.Font.Name = WrkGrd.Columns(ColInd).DefaultCellStyle.Font.Name
                                        End If
                                    End If
                                End If
                                Select Case WrkGrd.Columns(ColInd).DefaultCellStyle.Alignment
                                    Case DataGridViewContentAlignment.MiddleCenter
                                        XlsAux.ActiveCell.HorizontalAlignment = -4108
                                    Case DataGridViewContentAlignment.MiddleLeft
                                        XlsAux.ActiveCell.HorizontalAlignment = -4131
                                    Case DataGridViewContentAlignment.MiddleRight
                                        XlsAux.ActiveCell.HorizontalAlignment = -4152
                                End Select
                                ' Check box cells are written in the Wingdings font, one character
                                ' for True and another for any other value.
                                If WrkGrd.Columns(ColInd).CellType Is GetType(DataGridViewCheckBoxCell) Then
                                    XlsAux.ActiveCell.Font.Name = "Wingdings"
                                    If WrkGrd.Item(ColInd, RowInd).Value = True Then
                                        XlsAux.ActiveCell.Value = "ý"
                                    Else
                                        XlsAux.ActiveCell.Value = "¨"
                                    End If
                                ElseIf WrkGrd.Columns(ColInd).CellType Is GetType(DataGridViewImageCell) Or
                                   (WrkGrd.Item(ColInd, RowInd).Value.GetType.Name = "Bitmap") Then
                                    Dim TmpImg As Bitmap = CType(WrkGrd.Item(ColInd, RowInd).Value, Bitmap)
                                    'Save the image into a temporary file and paste that file into the sheet
                                    Dim Destin As String = Path.GetTempPath & "tempfile.bmp"
                                    TmpImg.Save(Destin)
                                    ' An image is saved to a temporary bitmap file, inserted as a
                                    ' picture at 75% of its pixel size (a 32 by 32 image becomes
                                    ' 24 by 24), centred horizontally in the cell 2 points below
                                    ' its top, and the file is then deleted.
                                    Dim ImgWdt As Single = CSng(TmpImg.Width * 0.75)
                                    Dim ImgHgt As Single = CSng(TmpImg.Height * 0.75)
                                    Dim ImgLft As Single = CSng(XlsAux.ActiveCell.Left + XlsAux.ActiveCell.Width / 2 - ImgWdt / 2.0)
                                    Dim ImgTop As Single = CSng(XlsAux.ActiveCell.Top + 2)
                                    XlsAux.ActiveSheet.Shapes.AddPicture(Destin, False, True, ImgLft, ImgTop, ImgWdt, ImgHgt)
                                    File.Delete(Destin)
                                Else
                                    XlsAux.ActiveCell.Value = WrkGrd.Item(ColInd, RowInd).FormattedValue.ToString.Trim
                                End If
                                ColPnt += 1
                            End If
                        Next
                        ColVis += 1
                    End If
                    ProgressBump(ActEdt)
                Next
                ' After the last row, the sheet's columns are fitted to their content and the cell
                ' below the written block is activated.
                XlsAux.ActiveSheet.Columns.AutoFit()
                XlsAux.Cells(RowAct + ColVis, 1).Activate()
                XlsAux.DisplayAlerts = True
                XlsAux.Interactive = True
                XlsAux.Calculation = -4105
                XlsAux.ScreenUpdating = True
                ProgressStop(ActEdt)
            Else
                ' The quick path copies the grid with SendToClipboard, pastes it into the active
                ' sheet and applies the grid's own font to the pasted selection.
                SendToClipboard(WrkGrd)
                'Excel Automation
                XlsAux.ActiveSheet.Paste()
                XlsAux.Selection.Font.Name = WrkGrd.Font.Name
                XlsAux.Selection.Font.Size = WrkGrd.Font.Size
                XlsAux.Selection.Columns.AutoFit()
            End If
        End If
        XlsAux = Nothing
    End Sub
    ''' <summary>
    ''' Send a datagrid to a file
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub SendToFile(ByVal WrkGrd As DataGridView)
        Dim SavDlg As SaveFileDialog
        Dim DswSav As String
        Dim StrSav As String
        Dim ExtStr As String
        If ActualRows(WrkGrd) <= 0 Then Exit Sub
        WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
        SavDlg = New SaveFileDialog()
        SavDlg.Title = "Save Grid Contents"
        ' The filter index order is CSV, HTML, XML, with CSV preselected.
        SavDlg.Filter = "Comma Separated Values (*.csv)|*.csv|Hypertext Markup Language (*.htm)|*.htm|Extensible Markup Language (*.xml)|*.xml"
        SavDlg.FilterIndex = 1
        ' With the overwrite prompt off and WriteAllText not appending, an existing file is
        ' replaced silently.
        SavDlg.OverwritePrompt = False
        If SavDlg.ShowDialog() = DialogResult.OK Then
            DswSav = SavDlg.FileName
            If IsValid(DswSav) Then
                StrSav = ""
                ExtStr = Path.GetExtension(DswSav).ToUpper
                ' The format comes from the file extension compared in upper case; any other
                ' extension writes nothing.
                If ExtStr = ".CSV" Then
                    StrSav = GridToCSV(WrkGrd)
                    My.Computer.FileSystem.WriteAllText(DswSav, StrSav, False)
                ElseIf ExtStr = ".HTM" Then
                    StrSav = GridToHtml(WrkGrd)
                    My.Computer.FileSystem.WriteAllText(DswSav, StrSav, False)
                ElseIf ExtStr = ".XML" Then
                    StrSav = GridToXML(WrkGrd)
                    My.Computer.FileSystem.WriteAllText(DswSav, StrSav, False)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes all the rows of data as fixed width text rows
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub SendToList(ByVal WrkGrd As DataGridView)
        Dim LinRow As String
        Dim LinCel As String
        Dim RowInd As Integer
        Dim ColInd As Integer
        Dim CelSiz As Integer
        Dim CelTxt As String
        Dim ColWth As List(Of Integer)
        Dim ColTxt As String
        Dim ColDat As String
        If ActualRows(WrkGrd) <= 0 Then Exit Sub
        WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
        ColWth = New List(Of Integer)
        For ColInd = 0 To WrkGrd.ColumnCount - 1
            CelSiz = 0
            For RowInd = 0 To WrkGrd.RowCount - 1
                If WrkGrd.Item(ColInd, RowInd).Value IsNot Nothing Then CelSiz = Math.Max(CelSiz, WrkGrd.Item(ColInd, RowInd).Value.ToString.Length)
            Next
            ' Each column's width is the length of its longest value plus 2 spaces: a longest
            ' value "ABCDE" gives 7. Header text is not measured, so LSet cuts a longer header to
            ' the width.
            ColWth.Add(CelSiz + 2)
        Next
        EchoString(ActEdt, Nothing, True)
        ' A non-empty caption is echoed first, underlined by dashes of the same length.
        If WrkGrd.Tag.Length Then
            EchoString(ActEdt, WrkGrd.Tag, True)
            EchoString(ActEdt, StrDup(WrkGrd.Tag.Length, "-"), True)
        End If
        LinRow = ""
        For ColInd = 0 To WrkGrd.ColumnCount - 1
            CelTxt = WrkGrd.Columns(ColInd).HeaderText
            ' LSet pads to the column width with spaces, or truncates text longer than it, so
            ' every column starts at the same place in each line.
            LinCel = LSet(CelTxt, ColWth(ColInd))
            LinRow &= LinCel
        Next
        EchoString(ActEdt, LinRow, True)
        ' All grid rows are listed, including the placeholder row when it exists.
        For RowInd = 0 To WrkGrd.RowCount - 1
            ColTxt = ""
            For ColInd = 0 To WrkGrd.ColumnCount - 1
                If WrkGrd.Item(ColInd, RowInd).Value IsNot Nothing Then
                    ColDat = WrkGrd.Item(ColInd, RowInd).Value.ToString
                    ColTxt &= LSet(ColDat, ColWth(ColInd))
                Else
                    ' A cell with no value is filled with spaces so the following columns stay
                    ' aligned.
                    ColTxt &= StrDup(ColWth(ColInd), " ")
                End If
            Next
            EchoString(ActEdt, ColTxt, True)
        Next
    End Sub
    ''' <summary>
    ''' Sends a datagrid to an mtext
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub SendToMtext(ByVal WrkGrd As DataGridView)
        Dim DlgFrm As Form = Nothing
        Dim PtoRes As PromptPointResult
        Dim RowInd As Integer
        Dim ColInd As Integer
        Dim Strrec As String
        Dim PtoOpt As PromptPointOptions
        Dim StrPtr As Point3d
        Dim MtxStr As String
        Dim CadDat As Database
        Dim CadTrf As Transaction
        Dim CadRec As BlockTableRecord
        Dim CadTbl As BlockTable

        If ActualRows(WrkGrd) <= 0 Then Exit Sub
        'Compose the Mtext content
        If WrkGrd.Parent IsNot Nothing Then
            ' The form holding the grid is hidden and disabled so the user can pick a point in the
            ' drawing; it is shown again at the end whether or not a point was picked.
            DlgFrm = WrkGrd.FindForm
            DlgFrm.Hide()
            DlgFrm.Enabled = False
        End If
        MtxStr = ""
        ' The caption, when set, becomes the first paragraph; "\P" is the MText paragraph break.
        If WrkGrd.Tag IsNot Nothing Then MtxStr &= WrkGrd.Tag & "\P"
        For RowInd = 0 To WrkGrd.RowCount - 1
            Strrec = ""
            For ColInd = 0 To WrkGrd.ColumnCount - 1
                ' Fields are joined by tabs and rows by "\P", with no break after the last row.
                Strrec &= IIf(ColInd > 0, vbTab, "")
                If WrkGrd.Item(ColInd, RowInd).Value IsNot Nothing Then Strrec &= WrkGrd.Item(ColInd, RowInd).Value.ToString
            Next
            MtxStr &= Strrec
            MtxStr &= IIf(RowInd < WrkGrd.RowCount - 1, "\P", "")
        Next
        'Get the location
        PtoOpt = New PromptPointOptions(vbCrLf & "DS> Upper Left Corner:")
        ' Cancelling the point prompt skips creation and the form is simply restored.
        PtoRes = ActEdt.GetPoint(PtoOpt)
        If PtoRes.Status = PromptStatus.OK Then
            StrPtr = PtoRes.Value
            CadDat = AcadApplication.DocumentManager.MdiActiveDocument.Database
            CadTrf = CadDat.TransactionManager.StartTransaction
            Using CadTrf
                CadTbl = CadDat.BlockTableId.GetObject(OpenMode.ForWrite)
                CadRec = CadTrf.GetObject(CadDat.CurrentSpaceId, OpenMode.ForWrite)
                Using MtxObj As New MText
                    MtxObj.SetDatabaseDefaults(CadDat)
                    MtxObj.Location = StrPtr
                    MtxObj.Attachment = AttachmentPoint.TopLeft
                    ' A width of 0 lets the text lay out without wrapping; once the entity is in
                    ' the database, its width is set from the measured width.
                    MtxObj.Width = 0
                    MtxObj.Contents = MtxStr
                    CadRec.AppendEntity(MtxObj)
                    CadTrf.AddNewlyCreatedDBObject(MtxObj, True)
                    ' The width is the actual width plus 5%, so a measured width of 40 becomes 42.
                    MtxObj.Width = MtxObj.ActualWidth * 1.05
                End Using
                CadTrf.Commit()
            End Using
        End If
        ' Parent is tested again to decide whether the form hidden earlier needs to be shown.
        If WrkGrd.Parent IsNot Nothing Then
            DlgFrm.Enabled = True
            DlgFrm.Show()
        End If
    End Sub
    ''' <summary>
    ''' Send a datagrid content to a new table
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Function SendToTable(ByVal WrkGrd As DataGridView) As ObjectId
        Dim TblId As ObjectId = ObjectId.Null
        Dim DlgFrm As Form = Nothing
        Dim PtoOpt As PromptPointOptions
        Dim PtoRes As PromptPointResult
        Dim StrPtr As Point3d
        Dim CadDat As Database
        Dim CadTrf As Transaction
        Dim CadRec As BlockTableRecord
        Dim CadTbl As BlockTable
        Dim ColLnt() As Integer
        Dim LstRow As Integer
        Dim ColCnt As Integer
        Dim TxtHgt As Double
        Dim CadTfr As TableStyle
        Dim CelVal As String
        Dim RowNum As Integer
        Dim ColNbr As Integer
        Dim CmpWhy As Color
        Dim CelStr As String
        Dim BlkNam As String
        Dim RowInd As Integer
        Dim ColInd As Integer

        ' ObjectId.Null is returned when there are no real rows, and also when the point prompt is
        ' cancelled.
        If ActualRows(WrkGrd) <= 0 Then Return TblId

        WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
        'Hide the original form
        If WrkGrd.Parent IsNot Nothing Then
            ' The form is hidden only when FindForm returns one, so the point can be picked in the
            ' drawing.
            DlgFrm = WrkGrd.FindForm
            If DlgFrm IsNot Nothing Then
                DlgFrm.Hide()
                DlgFrm.Enabled = False
            End If
        End If
        'Prompt the user for the insertion point
        PtoOpt = New PromptPointOptions(vbCrLf & "DS> Pick Upper Left Corner:")
        PtoRes = ActEdt.GetPoint(PtoOpt)
        If PtoRes.Status = PromptStatus.OK Then
            StrPtr = PtoRes.Value
            CadDat = AcadApplication.DocumentManager.MdiActiveDocument.Database
            CadTrf = CadDat.TransactionManager.StartTransaction
            Using CadTrf
                'Get a writable reference to the Block Table and Block Table Record
                CadTbl = CadDat.BlockTableId.GetObject(OpenMode.ForWrite)
                CadRec = CadTrf.GetObject(CadDat.CurrentSpaceId, OpenMode.ForWrite)
                CadTfr = CadTrf.GetObject(CadDat.Tablestyle, OpenMode.ForRead)
                'Retrieve the number of rows and columns
                RowNum = 0
                ' LstRow grows from the real row count to the full table row count, and RowNum
                ' ends as the first data row. With 10 rows, a title and a visible header, LstRow
                ' is 12 and RowNum 2, with the header placed in row 1.
                LstRow = IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount)
                ColCnt = WrkGrd.ColumnCount
                TxtHgt = CadTfr.TextHeight(RowType.DataRow)
                If CadTfr.IsTitleSuppressed = False Then
                    LstRow += 1
                    RowNum += 1
                End If
                ' A header row is written only when the current table style shows one and the
                ' grid's column headers are visible.
                If CadTfr.IsHeaderSuppressed = False And WrkGrd.ColumnHeadersVisible = True Then
                    LstRow += 1
                    RowNum += 1
                End If
                ' ColLnt holds, per column, the longest text written, used later to set column
                ' widths.
                ReDim ColLnt(ColCnt - 1)
                Using TblObj As New Table
                    'Set the table initial properties
                    TblObj.SetDatabaseDefaults(CadDat)
                    ' A new table starts with a default size from its defaults, so rows and
                    ' columns are inserted to make up the difference to LstRow and ColCnt.
                    TblObj.InsertRows(1, 1.0, LstRow - TblObj.Rows.Count)
                    TblObj.InsertColumns(1, 1.0, ColCnt - TblObj.Columns.Count)
                    TblObj.Position = StrPtr
                    If CadTfr.IsTitleSuppressed = False Then
                        ' When the style shows a title, the caption goes into cell (0,0).
                        TblObj.Cells(0, 0).TextString = WrkGrd.Tag.ToString
                        TblObj.Rows(0).Height = CadTfr.TextHeight(RowType.TitleRow) * 1.5
                    End If
                    'Header Count
                    If CadTfr.IsHeaderSuppressed = False And WrkGrd.ColumnHeadersVisible = True Then
                        For ColNbr = 0 To ColCnt - 1
                            CelVal = WrkGrd.Columns(ColNbr).HeaderText
                            ' The header sits in the row just above the first data row, and its
                            ' length seeds the column width.
                            TblObj.Cells(RowNum - 1, ColNbr).TextString = CelVal
                            ColLnt(ColNbr) = CelVal.Length
                        Next
                    End If
                    For RowInd = 0 To WrkGrd.RowCount - 1
                        For ColInd = 0 To ColCnt - 1
                            'Cell with content
                            If WrkGrd.Item(ColInd, RowInd).Value IsNot Nothing Then
                                CmpWhy = Nothing
                                CelStr = WrkGrd.Item(ColInd, RowInd).FormattedValue.ToString
                                'Check for block
                                If CelStr.StartsWith("<<") And CelStr.EndsWith(">>") And CelStr <> "<<>>" Then
                                    BlkNam = CelStr.Substring(2, CelStr.Length - 4)
                                    SupExtTable.SetBlock(TblObj, RowNum + RowInd, ColInd, BlkNam, 0)
                                Else
                                    TblObj.Cells(RowNum + RowInd, ColInd).TextString = CelStr
                                    TblObj.Cells(RowNum + RowInd, ColInd).Alignment = Data2Acad(WrkGrd.Columns(ColInd).DefaultCellStyle.Alignment)
                                    ' Black grid text is shown with colour index 7, and any other
                                    ' fore colour is converted by System2Color.
                                    If SupExtColorSys.IsBlack(WrkGrd.Item(ColInd, RowInd).Style.ForeColor) Then
                                        TblObj.Cells(RowNum + RowInd, ColInd).ContentColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 7)
                                    Else
                                        TblObj.Cells(RowNum + RowInd, ColInd).ContentColor = SupExtColorAcd.System2Color(WrkGrd.Item(ColInd, RowInd).Style.ForeColor)
                                    End If
                                    ColLnt(ColInd) = Math.Max(ColLnt(ColInd), CelStr.Length)
                                    CmpWhy = WrkGrd.Rows(RowInd).Cells(ColInd).Style.BackColor
                                    ' A background colour is applied only when the cell back
                                    ' colour is neither white nor black.
                                    If SupExtColorSys.IsWhite(CmpWhy) = False And SupExtColorSys.IsBlack(CmpWhy) = False Then
                                        TblObj.Cells(RowNum + RowInd, ColInd).BackgroundColor = Autodesk.AutoCAD.Colors.Color.FromRgb(CmpWhy.R, CmpWhy.G, CmpWhy.B)
                                    End If
                                End If
                            End If
                        Next ColInd
                    Next RowInd
                    'Row Attributes
                    For RowInd = 0 To LstRow - 1
                        ' This loop covers every row, title included, and sets the final heights
                        ' at 1.2 times the data text height: 2.5 gives 3.0.
                        TblObj.Rows(RowInd).Height = TxtHgt * 1.2
                    Next
                    For ColInd = 0 To ColCnt - 1
                        ' Width is the longest text length times 1.1 times the text height, plus
                        ' one text height: 8 characters at height 2.5 give 8 × 2.75 + 2.5 = 24.5.
                        TblObj.Columns(ColInd).Width = (ColLnt(ColInd) * (TxtHgt * 1.1)) + TxtHgt
                    Next
                    ' The layout is generated once all sizes are set, before the table is added to
                    ' the current space and the transaction committed.
                    TblObj.GenerateLayout()
                    'Table to database
                    CadRec.AppendEntity(TblObj)
                    CadTrf.AddNewlyCreatedDBObject(TblObj, True)
                    TblId = TblObj.ObjectId
                    CadTrf.Commit()

                End Using
            End Using
            SupExtEditor.Redraw(ActEdt, Nothing, 1)
        End If
        'Restore the original form
        If WrkGrd.Parent IsNot Nothing Then
            DlgFrm.Enabled = True
            DlgFrm.Show()
        End If
        ' On success the new table's id is returned so the caller can work with it further.
        Return TblId
    End Function
    ''' <summary>
    ''' Sends the data grid contents to a new Word document
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Sub SendToWord(ByVal WrkGrd As DataGridView, Optional HiQual As Boolean = False)
        Dim RelRec As Boolean
        Dim WrdApp As Object
        Dim WrgRng As Object
        Dim WrdTab As Object
        Dim ColCnt As Integer
        Dim FntNam As String
        Dim FntSiz As Integer
        Dim CelCol As Integer
        Dim CelRow As Integer
        Dim LstRow As Integer
        Dim ColPnt As Integer
        Dim RowPnt As Integer
        Dim ColFor As Color
        Dim CelRng As Object

        If ActualRows(WrkGrd) <= 0 Then Exit Sub
        WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)

        'Establish the Word connection
        RelRec = False
        ' With On Error Resume Next, failing to find a running Word leaves Err set and a new
        ' visible instance with a new document is started; every later error in this routine is
        ' also passed over.
        On Error Resume Next
        WrdApp = GetObject(, "Word.Application")
        If Err.Number = 0 Then
            RelRec = True
        Else
            WrdApp = CreateObject("Word.Application")
            WrdApp.Application.Visible = True
            WrdApp.Documents.Add()
            RelRec = True
        End If
        Err.Clear()
        If RelRec Then
            If HiQual Then
                ' The Word table gets one column per visible grid column.
                ColCnt = 0
                For ColPnt = 0 To WrkGrd.ColumnCount - 1
                    If WrkGrd.Columns(ColPnt).Visible Then ColCnt += 1
                Next
                ' The row count includes the header row: with the placeholder, RowCount already
                ' counts one row more than the data; without it, one is added.
                LstRow = CInt(IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount, WrkGrd.RowCount + 1))
                WrgRng = WrdApp.Selection.Range
                ' The table is created at Word's current selection with single inside and outside
                ' borders.
                WrdTab = WrdApp.ActiveDocument.Tables.Add(WrgRng, LstRow, ColCnt, , 1)
                WrdTab.Borders.InsideLineStyle = 1
                WrdTab.Borders.OutsideLineStyle = 1
                'Set Font info
                FntNam = WrkGrd.DefaultCellStyle.Font.Name
                FntSiz = CInt(WrkGrd.DefaultCellStyle.Font.Size)
                For ColPnt = 0 To WrkGrd.ColumnCount - 1
                    If WrkGrd.Columns(ColPnt).Visible Then
                        ' Word table cells are 1-based, hence the +1 on both indexes; the header
                        ' row is row 1, filled with bold header text.
                        WrdTab.Cell(1, CelCol + 1).Range.Text = WrkGrd.Columns(ColPnt).HeaderText
                        WrdTab.Cell(1, CelCol + 1).Range.Font.Name = FntNam
                        WrdTab.Cell(1, CelCol + 1).Range.Font.Size = FntSiz
                        WrdTab.Cell(1, CelCol + 1).Range.Font.Bold = True
                        CelCol += 1
                    End If
                Next
                ' CelRow moves past the header row and grows only for visible rows, so hidden rows
                ' leave no gaps.
                CelRow += 1
                'Dimension the progress bar
                ProgressInit(ActEdt, "Processing: ", LstRow)
                For RowPnt = 0 To LstRow - 1
                    If WrkGrd.Rows(RowPnt).Visible Then
                        CelCol = 0
                        For ColPnt = 0 To WrkGrd.ColumnCount - 1
                            If WrkGrd.Columns(ColPnt).Visible Then
                                ' Colour, font and check box handling follow the same rules as the
                                ' Excel export.
                                WrdTab.Cell(CelRow + 1, CelCol + 1).Range.Font.Name = FntNam
                                WrdTab.Cell(CelRow + 1, CelCol + 1).Range.Font.Size = FntSiz
                                If WrkGrd.Columns(ColPnt).CellType IsNot GetType(DataGridViewImageCell) Then
                                    ColFor = WrkGrd.Item(ColPnt, RowPnt).Style.ForeColor
                                    If ColFor.R <> 0 OrElse ColFor.G <> 0 OrElse ColFor.B <> 0 Then
                                        WrdTab.Cell(CelRow + 1, CelCol + 1).Range.Font.Color = RGB(ColFor.R, ColFor.G, ColFor.B)
                                    End If
                                    If WrkGrd.Columns(ColPnt).DefaultCellStyle.Font IsNot Nothing Then
                                        If WrkGrd.Columns(ColPnt).DefaultCellStyle.Font.Name <> FntNam Then
                                            WrdTab.Cell(CelRow + 1, CelCol + 1).Range.Font.Name = WrkGrd.Columns(ColPnt).DefaultCellStyle.Font.Name
                                        End If
                                    End If
                                End If
                                If WrkGrd.Columns(ColPnt).CellType Is GetType(DataGridViewCheckBoxCell) Then
                                    WrdTab.Cell(CelRow + 1, CelCol + 1).Range.Font.Name = "Wingdings"
                                    If WrkGrd.Item(ColPnt, RowPnt).Value = True Then
                                        WrdTab.Cell(CelRow + 1, CelCol + 1).Range.Text = "ý"
                                    Else
                                        WrdTab.Cell(CelRow + 1, CelCol + 1).Range.Text = "¨"
                                    End If
                                ElseIf WrkGrd.Columns(ColPnt).CellType Is GetType(DataGridViewImageCell) Then
                                    ' An image is saved to a temporary bitmap file, inserted as an
                                    ' inline picture in the cell's range, and the file is then
                                    ' deleted.
                                    Dim TmpImg As Bitmap = CType(WrkGrd.Item(ColPnt, RowPnt).Value, Bitmap)
                                    'Save the image into a temporary file and paste that file into the document
                                    Dim Destin As String = Path.GetTempPath & "tempfile.bmp"
                                    TmpImg.Save(Destin)
                                    CelRng = WrdTab.Cell(CelRow + 1, CelCol + 1).Range
                                    WrdApp.ActiveDocument.InlineShapes.AddPicture(Destin, False, True, CelRng)
                                    File.Delete(Destin)
                                Else
                                    WrdTab.Cell(CelRow + 1, CelCol + 1).Range.Text = WrkGrd.Item(ColPnt, RowPnt).FormattedValue.ToString.Trim
                                End If
                                CelCol += 1
                            End If
                        Next
                        CelRow += 1
                    End If
                    ProgressBump(ActEdt)
                    SupGenSystem.DoEvents()
                Next
                WrdTab.Columns.AutoFit()
                ProgressStop(ActEdt)
            Else
                ' The quick path copies the grid with SendToClipboard, sets the grid's font on
                ' Word's selection, collapses the selection and pastes there.
                SendToClipboard(WrkGrd)
                'Word Automation
                WrdApp.Selection.Font.Name = WrkGrd.Font.Name
                WrdApp.Selection.Font.Size = WrkGrd.Font.Size
                WrdApp.Selection.Collapse(Direction:=1)
                WrdApp.Selection.Paste()
            End If
        End If
        WrdApp = Nothing
    End Sub
    ''' <summary>
    ''' Sort the datagrid by the indicated column
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <param name="ColInd"></param>
    ''' <param name="SrtDir"></param>
    ''' <remarks></remarks>
    Public Sub Sort(WrkGrd As System.Windows.Forms.DataGridView, ColInd As Integer, Optional SrtDir As String = "A")

        ' Grids with fewer than two real rows are not sorted; the direction must be "A" or "D",
        ' and any other string leaves the order unchanged.
        If ActualRows(WrkGrd) <= 1 Then Exit Sub
        If SrtDir = "A" Then
            WrkGrd.Sort(WrkGrd.Columns(ColInd), System.ComponentModel.ListSortDirection.Ascending)
        ElseIf SrtDir = "D" Then
            WrkGrd.Sort(WrkGrd.Columns(ColInd), System.ComponentModel.ListSortDirection.Descending)
        End If
    End Sub
    ''' <summary>
    ''' Sort the datagrid by the named column
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <param name="ColNam"></param>
    ''' <param name="SrtDir"></param>
    ''' <remarks></remarks>
    Public Sub Sort(WrkGrd As System.Windows.Forms.DataGridView, ColNam As String, Optional SrtDir As String = "A")

        ' Same rules as the index-based overload, with the column looked up by Name.
        If ActualRows(WrkGrd) <= 1 Then Exit Sub
        If SrtDir = "A" Then
            WrkGrd.Sort(WrkGrd.Columns(ColNam), System.ComponentModel.ListSortDirection.Ascending)
        ElseIf SrtDir = "D" Then
            WrkGrd.Sort(WrkGrd.Columns(ColNam), System.ComponentModel.ListSortDirection.Descending)
        End If
    End Sub
    ''' <summary>
    ''' Fills a datagrid with data from a text file
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <param name="FilNam">name of the text file</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CSVToGrid(ByVal WrkGrd As DataGridView, ByVal FilNam As String) As Boolean
        Dim LinObj() As String
        Dim Records() As String
        Dim ColMax As Integer
        Dim RowTot As Integer
        Dim RowNdx As Integer
        Dim ColNdx As Integer

        ' The result stays False unless the file has been read and the grid filled; exceptions
        ' from reading propagate.
        CSVToGrid = False
        Using SR As StreamReader = New StreamReader(FilNam)
            ColMax = 0
            Dim AllTxt As String = SR.ReadToEnd
            SR.Close()
            If AllTxt.EndsWith(vbCrLf) Then AllTxt = AllTxt.Substring(0, AllTxt.Length - 2)
            LinObj = AllTxt.Split(New Char() {ControlChars.Cr})
            RowTot = LinObj.Length
            For RowNdx = 0 To RowTot - 1
                ' The grid width is the largest number of comma-separated fields in any line.
                ' Quotes are not handled, so a comma inside a quoted value starts a new column.
                Records = LinObj(RowNdx).Split(","c)
                ColMax = Math.Max(ColMax, Records.Length)
            Next
            WrkGrd.SuspendLayout()
            WrkGrd.Columns.Clear()
            WrkGrd.Rows.Clear()
            'Add new columns
            For ColInd As Integer = 1 To ColMax
                ' Columns and rows are rebuilt from scratch, with blank headers and names from
                ' DateTimeKey.
                WrkGrd.Columns.Add(DateTimeKey(Nothing), "")
            Next
            WrkGrd.Rows.Add(RowTot)
            For LinSec As Integer = 0 To RowTot - 1
                Dim LinStr As String = LinObj(LinSec)
                Dim ColTxt() As String = LinStr.Split(","c)
                For ColNdx = 0 To ColTxt.Length - 1
                    ' Fields are trimmed; the LF left at the start of each line by the CR split is
                    ' whitespace and goes with it.
                    WrkGrd.Item(ColNdx, LinSec).Value = ColTxt(ColNdx).Trim
                Next
            Next
            WrkGrd.ResumeLayout()
            WrkGrd.Refresh()
            CSVToGrid = True
        End Using
    End Function
    ''' <summary>
    ''' Maps a grid alignment onto an AutoCAD table cell alignment; NotSet and any unmatched value
    ''' become MiddleLeft.
    ''' </summary>
    Private Function Data2Acad(ByVal CelAli As DataGridViewContentAlignment) As CellAlignment
        Dim RetVal As CellAlignment = CellAlignment.MiddleLeft

        Select Case CelAli
            Case DataGridViewContentAlignment.BottomCenter
                RetVal = CellAlignment.BottomCenter
            Case DataGridViewContentAlignment.BottomLeft
                RetVal = CellAlignment.BottomLeft
            Case DataGridViewContentAlignment.BottomRight
                RetVal = CellAlignment.BottomRight
            Case DataGridViewContentAlignment.MiddleCenter
                RetVal = CellAlignment.MiddleCenter
            Case DataGridViewContentAlignment.MiddleLeft
                RetVal = CellAlignment.MiddleLeft
            Case DataGridViewContentAlignment.MiddleRight
                RetVal = CellAlignment.MiddleRight
            Case DataGridViewContentAlignment.TopCenter
                RetVal = CellAlignment.TopCenter
            Case DataGridViewContentAlignment.TopLeft
                RetVal = CellAlignment.TopLeft
            Case DataGridViewContentAlignment.TopRight
                RetVal = CellAlignment.TopRight
        End Select
        Return RetVal
    End Function
    ''' <summary>
    ''' Loads a datagrid from a given table
    ''' </summary>
    ''' <param name="TarGrd"></param>
    ''' <param name="SrcDat"></param>
    ''' <remarks></remarks>
    Public Sub GridFromTable(ByRef TarGrd As DataGridView, ByVal SrcDat As System.Data.DataTable)
        Dim DatCol As System.Data.DataColumn
        Dim CelRow As Integer
        Dim CelCol As Integer
        Dim OgnMod As DataGridViewAutoSizeColumnsMode

        TarGrd.SuspendLayout()
        OgnMod = TarGrd.AutoSizeColumnsMode
        TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        TarGrd.Rows.Clear()
        TarGrd.Columns.Clear()
        'Add the columns to the new datagrid
        For Each DatCol In SrcDat.Columns
            TarGrd.Columns.Add(DatCol.ColumnName, DatCol.ColumnName)
        Next
        If SrcDat.Rows.Count > 0 Then
            TarGrd.Rows.Add(SrcDat.Rows.Count)
            'populate and copy the cells
            For CelRow = 0 To SrcDat.Rows.Count - 1
                For CelCol = 0 To SrcDat.Columns.Count - 1
                    ' Values are stored as they are, keeping their types, and the grid Tag is not
                    ' touched, unlike FillFromData.
                    TarGrd.Item(CelCol, CelRow).Value = SrcDat.Rows.Item(CelRow).Item(CelCol)
                Next
            Next
        End If
        TarGrd.AutoSizeColumnsMode = OgnMod
        TarGrd.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Retrieves a datagrid content from an XML file
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <param name="FilNam"></param>
    ''' <remarks></remarks>
    Public Sub GridFromXML(ByVal WrkGrd As DataGridView, ByVal FilNam As String)
        'Clear the grid columns
        WrkGrd.Columns.Clear()
        ' Only the columns are cleared, because binding DataSource replaces the rows; the first
        ' table read from the file becomes the data source, and a file that yields no table makes
        ' Tables(0) throw.
        Using XmlRdr As System.Xml.XmlReader = System.Xml.XmlReader.Create(FilNam, New System.Xml.XmlReaderSettings())
            Using ds As New System.Data.DataSet()
                ds.ReadXml(XmlRdr)
                WrkGrd.DataSource = ds.Tables(0)
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Convert a datagrid into a csv text string
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GridToCSV(ByVal WrkGrd As DataGridView) As String
        Dim HdrCur As String = ""
        Dim CspSbd As New StringBuilder

        ' The first line joins header texts with commas, skipping the comma until the line holds
        ' text.
        For CelCol As Integer = 0 To WrkGrd.Columns.Count - 1
            HdrCur &= IIf(IsValid(HdrCur), ",", "")
            HdrCur &= WrkGrd.Columns(CelCol).HeaderText
        Next
        CspSbd.AppendLine(HdrCur)
        ' Rows.Count includes the placeholder row when it exists, so that row is written too.
        For CelRow As Integer = 0 To WrkGrd.Rows.Count - 1
            HdrCur = ""
            For CelCol As Integer = 0 To WrkGrd.Columns.Count - 1
                HdrCur &= IIf(CelCol > 0, ",", "")
                ' Values are appended unquoted, so a value containing a comma or line break
                ' changes the CSV layout.
                HdrCur &= WrkGrd.Rows(CelRow).Cells(CelCol).Value
            Next
            CspSbd.AppendLine(HdrCur)
        Next
        Return CspSbd.ToString
    End Function
    ''' <summary>
    ''' Converts the datagrid into an html string
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <remarks></remarks>
    Public Function GridToHtml(ByVal WrkGrd As DataGridView,
                               Optional ByVal FntNam As String = "",
                               Optional ByVal FntSiz As Integer = 0,
                               Optional ByVal GrdLin As Object = Nothing) As String
        Dim HtmSbd As StringBuilder
        Dim CelCon As String
        Dim CplDat As String
        Dim CplHdr As String
        Dim TxtClr As String
        Dim TxtNam As String
        Dim TxtTag As String
        Dim TxtSta As String
        Dim ColFor As Color
        Dim ImgBit As System.Drawing.Bitmap

        ' Empty or zero arguments fall back to the grid's default font, and a Nothing grid-line
        ' flag is taken from whether the grid draws cell borders.
        If FntNam = "" Then FntNam = WrkGrd.DefaultCellStyle.Font.Name
        If FntSiz = 0 Then FntSiz = CInt(WrkGrd.DefaultCellStyle.Font.Size)
        If GrdLin Is Nothing Then GrdLin = IIf(WrkGrd.CellBorderStyle = DataGridViewCellBorderStyle.None, False, True)
        HtmSbd = New StringBuilder
        ' The table uses collapsed borders, black grid lines when enabled and a 2-pixel cell
        ' padding.
        HtmSbd.AppendLine("<table style='font-family: " & FntNam & "; " &
                          "font-size: " & FntSiz.ToString & "pt; " &
                          "border-collapse: collapse' " &
                          "border='" & IIf(GrdLin = True, "1", "0") & "' bordercolor='#000000' cellpadding='2'>")
        ' The header row is written only when column headers are visible, with an empty first cell
        ' when row headers are shown and a grey bold cell for each visible column.
        If WrkGrd.ColumnHeadersVisible Then
            HtmSbd.AppendLine("<tr>")
            If WrkGrd.RowHeadersVisible Then HtmSbd.AppendLine("<td>&nbsp;</td>")
            For CelCol As Integer = 0 To WrkGrd.ColumnCount - 1
                If WrkGrd.Columns(CelCol).Visible Then
                    HtmSbd.AppendLine("<td bgcolor='#E0E0E0' align='center' valign='middle'>" &
                                      "<b>&nbsp;" & WrkGrd.Columns(CelCol).HeaderText & "&nbsp;</b></td>")
                End If
            Next
            HtmSbd.AppendLine("</tr>")
        End If
        ' Only real, visible rows are written, so the placeholder and hidden rows do not appear.
        For CelRow As Integer = 0 To ActualRows(WrkGrd) - 1
            If WrkGrd.Rows(CelRow).Visible Then
                HtmSbd.AppendLine("<tr>")
                If WrkGrd.RowHeadersVisible Then
                    CelCon = WrkGrd.Rows(CelRow).HeaderCell.FormattedValue
                    ' An empty row header becomes a non-breaking space so the cell keeps its
                    ' height and borders.
                    CelCon = IIf(CelCon.Length = 0, "&nbsp;", CelCon)
                    HtmSbd.AppendLine("<td align='right' valign='middle'>" & CelCon & "</td>")
                End If
                For CelCol As Integer = 0 To WrkGrd.ColumnCount - 1
                    If WrkGrd.Columns(CelCol).Visible Then
                        CplDat = ""
                        CplHdr = ""
                        TxtSta = ""
                        TxtTag = ""
                        If WrkGrd.Columns(CelCol).CellType IsNot GetType(DataGridViewImageCell) Then
                            TxtClr = ""
                            TxtNam = ""
                            ColFor = WrkGrd.Item(CelCol, CelRow).Style.ForeColor
                            ' A font colour attribute is built only for non-black text, and a face
                            ' attribute only when the column font differs from the table font.
                            If ColFor.R <> 0 OrElse ColFor.G <> 0 OrElse ColFor.B <> 0 Then TxtClr = "color='#" & SupExtColorSys.ToHexSix(ColFor) & "'"
                            If WrkGrd.Columns(CelCol).DefaultCellStyle.Font IsNot Nothing Then
                                If WrkGrd.Columns(CelCol).DefaultCellStyle.Font.Name <> FntNam Then TxtNam = "face='" & WrkGrd.Columns(CelCol).DefaultCellStyle.Font.Name & "'"
                            End If
                            ' A font tag wraps the text only when at least one attribute was
                            ' built, carrying whichever attributes exist.
                            If IsValid(TxtClr) AndAlso IsValid(TxtNam) Then
                                TxtSta = "<font " & TxtClr & " " & TxtNam & ">"
                                TxtTag = "</font>"
                            ElseIf IsValid(TxtClr) AndAlso TxtNam.Length = 0 Then
                                TxtSta = "<font " & TxtClr & ">"
                                TxtTag = "</font>"
                            ElseIf TxtClr.Length = 0 AndAlso IsValid(TxtNam) Then
                                TxtSta = "<font " & TxtNam & ">"
                                TxtTag = "</font>"
                            End If
                        End If
                        ' The column's default alignment becomes the cell's align and valign
                        ' attributes; NotSet is written as left and middle.
                        Select Case WrkGrd.Columns(CelCol).DefaultCellStyle.Alignment
                            Case DataGridViewContentAlignment.NotSet
                                CplDat = "align='left' valign='middle'"
                            Case DataGridViewContentAlignment.BottomCenter
                                CplDat = "align='center' valign='bottom'"
                            Case DataGridViewContentAlignment.BottomLeft
                                CplDat = "align='left' valign='bottom'"
                            Case DataGridViewContentAlignment.BottomRight
                                CplDat = "align='right' valign='bottom'"
                            Case DataGridViewContentAlignment.MiddleCenter
                                CplDat = "align='center' valign='middle'"
                            Case DataGridViewContentAlignment.MiddleLeft
                                CplDat = "align='left' valign='middle'"
                            Case DataGridViewContentAlignment.MiddleRight
                                CplDat = "align='right' valign='middle'"
                            Case DataGridViewContentAlignment.TopCenter
                                CplDat = "align='center' valign='top'"
                            Case DataGridViewContentAlignment.TopLeft
                                CplDat = "align='left' valign='top'"
                            Case DataGridViewContentAlignment.TopRight
                                CplDat = "align='right' valign='top'"
                        End Select
                        If WrkGrd.Columns(CelCol).CellType Is GetType(DataGridViewCheckBoxCell) Then
                            ' A check box cell holds one entity when its value is True and a
                            ' non-breaking space otherwise, inside any font tag.
                            CplHdr = "<td " & CplDat & ">" & TxtSta & IIf(WrkGrd.Item(CelCol, CelRow).Value = True, "&#8730;", "&nbsp") & TxtTag & "</td>"
                        ElseIf WrkGrd.Columns(CelCol).CellType Is GetType(DataGridViewImageCell) Then
                            ImgBit = CType(WrkGrd.Item(CelCol, CelRow).Value, Bitmap)
                            'Establish transparencies pixel by pixel
                            For ImgRow As Integer = 0 To ImgBit.Height - 1
                                For ImgCol As Integer = 0 To ImgBit.Width - 1
                                    ' Fully transparent black pixels are set to Color.Transparent,
                                    ' changing the bitmap held in the grid cell itself.
                                    If ImgBit.GetPixel(ImgCol, ImgRow) = Color.FromArgb(0, 0, 0, 0) Then
                                        ImgBit.SetPixel(ImgCol, ImgRow, Color.Transparent)
                                    End If
                                Next
                            Next
                            ' The image is embedded in the page as base64 data from
                            ' SupExtImage.ToBase64, so the HTML needs no separate image file.
                            CplHdr = "<td " & CplDat & "><img border='0' src='data:image/bmp;base64," &
                                     SupExtImage.ToBase64(ImgBit) & "'></td>"
                        Else
                            CplHdr = "<td " & CplDat & ">" & TxtSta & WrkGrd.Item(CelCol, CelRow).FormattedValue.ToString.Trim & TxtTag & "</td>"
                        End If
                        HtmSbd.AppendLine(CplHdr)
                    End If
                Next
                HtmSbd.AppendLine("</tr>")
            End If
        Next
        HtmSbd.AppendLine("</table>")
        Return HtmSbd.ToString
    End Function
    ''' <summary>
    ''' Return the datagrid content as an xml string
    ''' </summary>
    ''' <param name="WrkGrd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GridToXML(ByVal WrkGrd As DataGridView) As String
        Dim ColNam As String = ""
        Dim sb As New StringBuilder(10000)

        ' Each grid row becomes a RowData element with one child per column, and Rows.Count
        ' includes the placeholder row when it exists.
        sb.AppendLine("<?xml version='1.0'?>")
        sb.AppendLine("<GridData>")
        For RowInd As Integer = 0 To WrkGrd.Rows.Count - 1
            sb.AppendLine("  <RowData>")
            For ColInd As Integer = 0 To WrkGrd.Columns.Count - 1
                ColNam = WrkGrd.Columns(ColInd).Name
                ' Element names come from column Name, so each Name must be a valid XML element
                ' name. Values are written as formatted text with XML special characters escaped.
                sb.AppendLine("    <" & ColNam & ">" & System.Security.SecurityElement.Escape(System.Convert.ToString(WrkGrd.Rows(RowInd).Cells(ColInd).FormattedValue)) & "</" & ColNam & ">")
            Next
            sb.AppendLine("  </RowData>")
        Next
        sb.AppendLine("</GridData>")
        Return sb.ToString
    End Function

End Module
#End If

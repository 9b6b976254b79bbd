Imports Bricscad.EditorInput
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Public Module SupExtTable
    ''' <summary>
    ''' Resize Cells of a Table Object to Fit Text
    ''' </summary>
    ''' <param name="TblObj">[Table] Object Table</param>
    ''' <param name="SclFac">[Double/Optional]  ScaleFactor [Default=1.05]</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub AutoSizeColumns(ByVal TblObj As Table, Optional ByVal SclFac As Double = 1.05)
        ' Regeneration is held off while every cell is measured and resized, then switched back on
        ' before the single GenerateLayout at the end.
        TblObj.SuppressRegenerateTable(True)
        ' Despite the names, ColWid holds one entry per row, the tallest text in that row. RowLst
        ' holds one entry per column, the widest text in that column.
        Dim Stl As TableStyle = TblObj.TableStyle.GetObject(OpenMode.ForRead)
        Dim HgtDef As Double = Stl.TextHeight(RowType.DataRow), ColWid As List(Of Double), RowHgt As Double
        ColWid = New List(Of Double)
        For Row = 0 To TblObj.Rows.Count - 1 : ColWid.Add(0) : Next
        Dim RowLst As New List(Of Double)
        For Col = 0 To TblObj.Columns.Count - 1
            RowHgt = 0
            For Row = 0 To TblObj.Rows.Count - 1
                ' Cells with no valid text are skipped, so a column of only such cells ends up as
                ' wide as its two margins.
                If SupExtStrings.IsValid(TblObj.Cells(Row, Col).TextString) Then
                    Using Mtx As New MText
                        Dim tmpVal As Double = TblObj.Cells(Row, Col).TextHeight.Value
                        ' Heights of 0.1 or less fall back to the height of the last measured
                        ' cell, which is the style's data row text height until one has been
                        ' measured.
                        Mtx.TextHeight = IIf(tmpVal > 0.1, tmpVal, HgtDef)
                        Mtx.SetContents(TblObj.Cells(Row, Col).TextString)
                        ColWid(Row) = Math.Max(Mtx.ActualHeight, ColWid(Row))
                        RowHgt = Math.Max(RowHgt, Mtx.ActualWidth)
                        HgtDef = Mtx.TextHeight
                    End Using
                End If
            Next
            RowLst.Add(RowHgt)
        Next

        ' Width is the widest text times SclFac plus both horizontal margins: 10 * 1.05 + 2 * 0.5
        ' = 11.5.
        For Col = 0 To TblObj.Columns.Count - 1 : TblObj.Columns(Col).Width = RowLst(Col) * SclFac + Stl.HorizontalCellMargin * 2 : Next
        ' Height is the tallest text times SclFac plus six vertical margins: 2.5 * 1.05 + 6 * 0.25
        ' = 4.125.
        For Row = 0 To TblObj.Rows.Count - 1 : TblObj.Rows(Row).Height = ColWid(Row) * SclFac + Stl.VerticalCellMargin * 6 : Next
        TblObj.SuppressRegenerateTable(False)
        TblObj.GenerateLayout()
    End Sub

    ''' <summary>
    ''' Return First Entry of Table
    ''' </summary>
    ''' <param name="TblObj">[Table] Object Table</param>
    ''' <returns>[Integer]</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function FirstRow(ByVal TblObj As Table) As Integer
        ' Counts the title and header rows the style shows, so 0, 1 or 2. It is 0 when the table
        ' style is not valid.
        FirstRow = 0
        If TblObj.TableStyle.IsValid Then
            Dim Stl As TableStyle = TblObj.TableStyle.GetObject(OpenMode.ForRead)
            If Not Stl.IsTitleSuppressed Then FirstRow += 1
            If Not Stl.IsHeaderSuppressed Then FirstRow += 1
        End If
    End Function

    ''' <summary>
    ''' Return Row of Table Header
    ''' </summary>
    ''' <param name="TblObj">[Table] Object Table</param>
    ''' <returns>[Integer]</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function HeaderRow(ByVal TblObj As Table) As Integer
        ' Index of the header row, or -1 when the style suppresses it.
        HeaderRow = 0
        If TblObj.TableStyle.IsValid Then
            Dim Stl As TableStyle = TblObj.TableStyle.GetObject(OpenMode.ForRead)
            If Not Stl.IsTitleSuppressed Then HeaderRow += 1
            If Stl.IsHeaderSuppressed Then HeaderRow = -1
        End If
    End Function

    ''' <summary>
    ''' Initiate Table With Specific Title And Specific Columns
    ''' </summary>
    ''' <param name="TblObj">[Table] Object Table</param>
    ''' <param name="TitStr">[String] Table Title</param>
    ''' <param name="ColLst">[List(Of ToolPac.SupExtTable.TableColumn)] List Of Title For Each Column - See TableColumn Type</param>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub Initialize(TblObj As Table, TitStr As String, ColLst As List(Of TableColumn))
        Dim Col As Integer = 0
        TblObj.SetDatabaseDefaults(ActDbs)
        TblObj.TableStyle = ActDbs.Tablestyle
        Dim HedRow As Integer = HeaderRow(TblObj)
        Dim Nr As Integer = ColLst.Count - 1, Nh As Double
        Dim Style As TableStyle = TblObj.TableStyle.GetObject(OpenMode.ForRead)
        If Not Style.IsTitleSuppressed Then
            ' The title row goes in first so the title lands in row 0, using the style's title
            ' text height as row height.
            TblObj.InsertRows(TblObj.Rows.Count, Style.TextHeight(RowType.TitleRow), 1) : TblObj.Cells(0, 0).TextString = TitStr
            ' Only columns already in the table are centred here; those added below get their own
            ' alignment.
            For Col = 0 To TblObj.Columns.Count - 1 : TblObj.Cells(0, Col).Alignment = CellAlignment.MiddleCenter : Next
        End If
        If Not Style.IsHeaderSuppressed Then TblObj.InsertRows(TblObj.Rows.Count, Style.TextHeight(RowType.HeaderRow), 1)
        Nh = Style.TextHeight(RowType.DataRow)
        Nr = ColLst.Count - 1
        ' Adds ColLst.Count - 1 columns of width 1 at the front. The loop below addresses
        ' ColLst.Count columns, so the table must already hold one.
        TblObj.InsertColumns(0, 1, Nr)
        Col = 0
        For Each cCol In ColLst
            ' Width is ColWid times data text height times 1.25: 8 * 2.5 * 1.25 = 25.
            TblObj.Columns(Col).Width = cCol.ColWid * Nh * 1.25
            ' Values other than 1 to 3 keep the column's current alignment.
            Select Case cCol.ColAli
                Case 1 : TblObj.Columns(Col).Alignment = Teigha.DatabaseServices.CellAlignment.TopLeft
                Case 2 : TblObj.Columns(Col).Alignment = Teigha.DatabaseServices.CellAlignment.TopCenter
                Case 3 : TblObj.Columns(Col).Alignment = Teigha.DatabaseServices.CellAlignment.TopRight
            End Select
            TblObj.Columns(Col).Name = cCol.ColNam
            If HedRow > -1 Then
                TblObj.Cells(HedRow, Col).Value = cCol.ColNam
                TblObj.Cells(HedRow, Col).Alignment = CellAlignment.MiddleCenter
            End If
            Col += 1
        Next
        If Not Style.IsTitleSuppressed Then
            ' Merging waits until all columns exist so the title spans columns 0 to Nr. The text
            ' is then set again on the merged cell.
            Dim Rng As CellRange : Rng = CellRange.Create(TblObj, 0, 0, 0, Nr) : TblObj.MergeCells(Rng) : TblObj.Cells(0, 0).TextString = TitStr
        End If
        TblObj.GenerateLayout()
    End Sub

    ''' <summary>
    ''' Convert the Table to Special Title Height and DataRowi Height and Insert 1 Title Row
    ''' </summary>
    ''' <param name="TblObj">[Table] Object Table</param>
    ''' <param name="NewCnt">[Integer] Number of Data Rows</param>
    ''' <param name="RowHgt">[Double] Height of Data Rows. Default is 1.0</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetDataRowCount(TblObj As Table, NewCnt As Integer, Optional RowHgt As Double = 1)
        Dim Din As Integer = FirstRow(TblObj), It As Integer
        Dim DeltaIn As Integer = Din + NewCnt
        ' The target total is the leading rows plus NewCnt. With title and header (2) and NewCnt
        ' 5, a 10-row table loses 3 rows and a 4-row table gains 3.
        Dim DeltaRows As Integer = TblObj.Rows.Count - DeltaIn
        If DeltaRows < 0 Then
            ' New rows are appended at the end with height RowHgt.
            TblObj.InsertRows(TblObj.Rows.Count, RowHgt, Math.Abs(DeltaRows))
        ElseIf DeltaRows > 0 Then
            ' Rows are removed from the first data row onward, so the leading data rows go, not
            ' the trailing ones.
            TblObj.DeleteRows(Din, Math.Abs(DeltaRows))
        End If
        'Change the TitleHeight Value
        Dim HedRow As Integer
        Dim Stl As TableStyle = TblObj.TableStyle.GetObject(OpenMode.ForRead)
        ' Title and header cells take text height and background from the style on every call,
        ' whatever the change in row count.
        If Not Stl.IsTitleSuppressed Then
            For It = 0 To TblObj.Columns.Count - 1
                TblObj.Cells(0, It).TextHeight = Stl.TextHeight(RowType.TitleRow)
                TblObj.Cells(0, It).BackgroundColor = Stl.BackgroundColor(RowType.TitleRow)
            Next
        End If
        If Not Stl.IsHeaderSuppressed Then
            HedRow = HeaderRow(TblObj)
            For It = 0 To TblObj.Columns.Count - 1
                TblObj.Cells(HedRow, It).TextHeight = Stl.TextHeight(RowType.HeaderRow)
                TblObj.Cells(HedRow, It).BackgroundColor = Stl.BackgroundColor(RowType.HeaderRow)
            Next
        End If
        TblObj.GenerateLayout()
    End Sub

    ''' <summary>
    ''' Set New Width to a Table and Resize Columns
    ''' </summary>
    ''' <param name="TblObj">[Table] Object Table</param>
    ''' <param name="NewWid">[Double] New Width</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetWidth(TblObj As Table, NewWid As Double)
        ' Only shrinks. A NewWid equal to or above the current width leaves the table unchanged.
        If TblObj.Width > NewWid Then
            Dim ColPer As New List(Of Double)
            ' Each column's share is taken before Width changes, since shares are relative to the
            ' old width. Columns of 30 and 70 in a width of 100 become 15 and 35 at NewWid 50.
            For C = 0 To TblObj.Columns.Count - 1 : ColPer.Add(TblObj.Columns(C).Width / TblObj.Width) : Next
            TblObj.Width = NewWid
            For C = 0 To TblObj.Columns.Count - 1 : TblObj.Columns(C).Width = TblObj.Width * ColPer(C) : Next
        End If
    End Sub

    ''' <summary>
    ''' Set Contents of a Table-Cell with a BlockTableRecord
    ''' </summary>
    ''' <param name="TblObj">[Table] Object Table</param>
    ''' <param name="RowInd">[Integer] Index of Row</param>
    ''' <param name="ColInd">[Integer] Index of Column</param>
    ''' <param name="BlkNam">[String] Name of BlockTable</param>
    ''' <param name="BlkScl">[Double/Optional] Scale Factor [Default=0, Auto Fit]</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetBlock(TblObj As Table, RowInd As Integer, ColInd As Integer, BlkNam As String,
                        Optional BlkScl As Double = 0)
        ' An unknown block name leaves the cell unchanged.
        Dim BlkRec As BlockTableRecord = BlockRecByName(ActDbs, BlkNam, OpenMode.ForRead)
        If Not BlkRec Is Nothing Then
            ' A positive BlkScl fixes the scale with auto fit off; 0 or less lets the block fit
            ' the cell.
            If BlkScl > 0 Then
                TblObj.SetBlockTableRecordId(RowInd, ColInd, BlkRec.ObjectId, False)
                TblObj.SetBlockScale(RowInd, ColInd, BlkScl)
            Else
                TblObj.SetBlockTableRecordId(RowInd, ColInd, BlkRec.ObjectId, True)
            End If
            TblObj.SetAlignment(RowInd, ColInd, CellAlignment.MiddleCenter)
        End If
    End Sub

    ''' <summary>
    ''' Define Type of a TableColumns
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure TableColumn
        ''' <summary>
        ''' ColAli selects 1 top left, 2 top centre, 3 top right. ColWid is in units of data text
        ''' height times 1.25, as used by Initialize.
        ''' </summary>
        Public ColNam As String, ColAli As Integer, ColWid As Integer
    End Structure
End Module

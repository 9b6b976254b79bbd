' Extension methods that build and resize AutoCAD tables from the table's own table style.
' Initialize applies the database defaults and current style, adds title and header rows, creates
' columns from a list of TableColumn values, and writes each column name into the header row that
' HeaderRow locates. SetDataRowCount uses FirstRow to grow or shrink the rows under the title and
' header, then copies the first data row's formatting down. AutoSizeColumns measures each cell's
' text with a temporary MText, and SetWidth shrinks the table while keeping each column's share of
' it. Each method opens the style through ObjectId.GetObject, so calls need an open transaction.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Public Module SupExtTable
    ''' <summary>
    ''' Describes one column for Initialize: ColWid counts multiples of the data text height, and
    ''' ColAli values 1 to 3 pick top left, center or right, while any other value leaves the column
    ''' alignment as it is.
    ''' </summary>
    Public Structure TableColumn
        Public ColNam As String
        Public ColAli As Integer
        Public ColWid As Integer
    End Structure

#Region "Wrapper"
    ''' <summary>
    ''' AutoAdjusts Column And Row Width
    ''' </summary>
    ''' <param name="TblObj"></param>
    ''' <param name="SclFac">Scale Factor</param>
    <Extension()> Public Sub AutoSizeColumns(ByVal TblObj As Table, Optional ByVal SclFac As Double = 1.05)
        Dim TblStyObj As TableStyle = TblObj.TableStyle.GetObject(OpenMode.ForRead)
        ' Regeneration stays off while the widths and heights change, and is turned back on before
        ' the final GenerateLayout.
        TblObj.SuppressRegenerateTable(True)
        Dim RowHigVal As Double = TblStyObj.TextHeight(RowType.DataRow)
        Dim RowHigLst As New List(Of Double)
        ' One slot per row collects the tallest text height found in that row across all columns.
        For RowInd As Integer = 0 To TblObj.Rows.Count - 1 : RowHigLst.Add(0.0) : Next
        Dim ColWidLst As New List(Of Double)
        For ColInd As Integer = 0 To TblObj.Columns.Count - 1
            Dim ColWid As Double = 0.0
            For RowInd As Integer = 0 To TblObj.Rows.Count - 1
                If TblObj.Cells(RowInd, ColInd).TextString.IsValid Then
                    Using MTxtObj As New MText
                        Dim TexLoc As Double = CDbl(TblObj.Cells(RowInd, ColInd).TextHeight)
                        ' A cell with a height of 0.1 or less borrows the last measured text
                        ' height, which starts at the style's data row text height.
                        MTxtObj.TextHeight = IIf(TexLoc > 0.1, TexLoc, RowHigVal)
                        MTxtObj.SetContents(TblObj.Cells(RowInd, ColInd).TextString)
                        ' Row height keeps the maximum over columns, and column width keeps the
                        ' maximum over rows.
                        RowHigLst(RowInd) = Math.Max(MTxtObj.ActualHeight, RowHigLst(RowInd))
                        ColWid = Math.Max(ColWid, MTxtObj.ActualWidth) : RowHigVal = MTxtObj.TextHeight
                    End Using
                End If
            Next : ColWidLst.Add(ColWid)
        Next
        ' Widths get the scale plus two horizontal margins; a widest text of 10 with factor 1.05
        ' and margin 0.5 gives 10.5 + 1.0 = 11.5.
        For ColInd As Integer = 0 To TblObj.Columns.Count - 1 : TblObj.Columns(ColInd).Width = ColWidLst(ColInd) * SclFac + TblStyObj.HorizontalCellMargin * 2.0 : Next
        ' Heights add six vertical margins; text 2.0 high, factor 1.05 and margin 0.5 gives 2.1 +
        ' 3.0 = 5.1.
        For RowInd As Integer = 0 To TblObj.Rows.Count - 1 : TblObj.Rows(RowInd).Height = RowHigLst(RowInd) * SclFac + TblStyObj.VerticalCellMargin * 6.0 : Next
        TblObj.SuppressRegenerateTable(False) : TblObj.GenerateLayout()
    End Sub
#End Region

#Region "Dimension"

    ''' <summary>
    ''' Get First Data Row Index
    ''' </summary>
    ''' <param name="TblObj"></param>
    ''' <returns></returns>
    <Extension()> Public Function FirstRow(ByVal TblObj As Table) As Integer
        ' Counts the title and header rows the style shows, so the result is 0, 1 or 2, and 0 when
        ' the style id is not valid.
        FirstRow = 0 : If TblObj.TableStyle.IsValid Then
            Dim TblStyObj As TableStyle = TblObj.TableStyle.GetObject(OpenMode.ForRead)
            If Not TblStyObj.IsTitleSuppressed Then FirstRow += 1
            If Not TblStyObj.IsHeaderSuppressed Then FirstRow += 1
        End If
    End Function

    ''' <summary>
    ''' Get Header Index
    ''' </summary>
    ''' <param name="TblObj"></param>
    ''' <returns></returns>
    <Extension()> Public Function HeaderRow(ByVal TblObj As Table) As Integer
        ' Gives 1 below a shown title, 0 without one, and -1 when the header is suppressed.
        HeaderRow = 0 : If TblObj.TableStyle.IsValid Then
            Dim TblStyObj As TableStyle = TblObj.TableStyle.GetObject(OpenMode.ForRead)
            If Not TblStyObj.IsTitleSuppressed Then HeaderRow += 1
            If TblStyObj.IsHeaderSuppressed Then HeaderRow = -1
        End If
    End Function

    ''' <summary>
    ''' Inserts Columns, Titles And Headers
    ''' </summary>
    ''' <param name="TblObj"></param>
    ''' <param name="TitStr"></param>
    ''' <param name="ColLst"></param>
    ''' <remarks>Header Sometimes Named For Column</remarks>
    <Extension()> Public Sub Initialize(ByVal TblObj As Table, ByVal TitStr As String, ByVal ColLst As List(Of TableColumn))
        ' The style is assigned before anything else so that HeaderRow and the style reads below
        ' see the current database style.
        Dim ColInd As Integer = 0 : TblObj.SetDatabaseDefaults(ActDbs) : TblObj.TableStyle = ActDbs.Tablestyle
        Dim HedInd As Integer = HeaderRow(TblObj)
        Dim MaxInd As Integer = ColLst.Count - 1
        Dim HgtTex As Double
        With TblObj.TableStyle.GetObject(OpenMode.ForRead)
            If Not .IsTitleSuppressed Then
                ' The title row is appended and given its text here; the text is set again after
                ' the merge further down.
                TblObj.InsertRows(TblObj.Rows.Count, .TextHeight(RowType.TitleRow), 1) : TblObj.Cells(0, 0).TextString = TitStr
                For ColIex As Integer = 0 To TblObj.Columns.Count - 1 : TblObj.Cells(0, ColIex).Alignment = CellAlignment.MiddleCenter : Next
            End If
            If Not .IsHeaderSuppressed Then TblObj.InsertRows(TblObj.Rows.Count, .TextHeight(RowType.HeaderRow), 1)
            ' Adds MaxInd columns at index 0 with a placeholder width of 1.0 that the loop
            ' overwrites; the loop needs at least ColLst.Count columns to index.
            HgtTex = .TextHeight(RowType.DataRow) : TblObj.InsertColumns(0, 1.0, MaxInd)
        End With
        For Each ColStc As TableColumn In ColLst
            ' A ColWid of 10 with data text height 2.5 gives 10 * 2.5 * 1.25 = 31.25.
            TblObj.Columns(ColInd).Width = ColStc.ColWid * HgtTex * 1.25
            Select Case ColStc.ColAli
                Case 1 : TblObj.Columns(ColInd).Alignment = CellAlignment.TopLeft
                Case 2 : TblObj.Columns(ColInd).Alignment = CellAlignment.TopCenter
                Case 3 : TblObj.Columns(ColInd).Alignment = CellAlignment.TopRight
            End Select : TblObj.Columns(ColInd).Name = ColStc.ColNam
            ' HedInd is -1 when the header is suppressed, so column names then go only to
            ' Columns().Name.
            If HedInd > -1 Then
                TblObj.Cells(HedInd, ColInd).Value = ColStc.ColNam
                TblObj.Cells(HedInd, ColInd).Alignment = CellAlignment.MiddleCenter
            End If : ColInd += 1
        Next
        If Not TblObj.TableStyle.GetObject(OpenMode.ForRead).IsTitleSuppressed Then
            ' The title row is merged across columns 0 to MaxInd only after those columns exist,
            ' and its text is written again into the merged cell.
            Dim CelTit As CellRange = CellRange.Create(TblObj, 0, 0, 0, MaxInd)
            TblObj.MergeCells(CelTit) : TblObj.Cells(0, 0).TextString = TitStr
        End If : TblObj.GenerateLayout()
    End Sub

    ''' <summary>
    ''' Inserts Block In Table Cell
    ''' </summary>
    ''' <param name="TblObj"></param>
    ''' <param name="RowInd"></param>
    ''' <param name="ColInd"></param>
    ''' <param name="BlkNam"></param>
    ''' <param name="BlkScl"></param>
    <Extension()> Public Sub SetBlock(ByVal TblObj As Table, ByVal RowInd As Integer, ByVal ColInd As Integer, ByVal BlkNam As String, Optional ByVal BlkScl As Double = 0)
        ' If no block record is returned for the name, the cell is left unchanged.
        Dim BlkRec As BlockTableRecord = BlockRecByName(ActDbs, BlkNam, OpenMode.ForRead)
        If BlkRec IsNot Nothing Then
            TblObj.Cells(RowInd, ColInd).BlockTableRecordId = BlkRec.ObjectId
            ' A positive scale fixes the first cell content at that scale, while zero or a
            ' negative value switches it to auto scale.
            If BlkScl > 0.0 Then
                TblObj.Cells(RowInd, ColInd).Contents(0).IsAutoScale = False
                TblObj.Cells(RowInd, ColInd).Contents(0).Scale = BlkScl
            Else : TblObj.Cells(RowInd, ColInd).Contents(0).IsAutoScale = True
            End If
            TblObj.Cells(RowInd, ColInd).Alignment = CellAlignment.MiddleCenter
        End If
    End Sub

    ''' <summary>
    ''' Sets New Row Coundt
    ''' </summary>
    ''' <param name="TblObj"></param>
    ''' <param name="NewCnt"></param>
    ''' <param name="RowHgt"></param>
    <Extension()> Public Sub SetDataRowCount(ByVal TblObj As Table, ByVal NewCnt As Integer, Optional ByVal RowHgt As Double = 1.0)
        ' RowSub is current rows minus wanted rows; with 10 rows, FirstRow 2 and NewCnt 5 it is 3,
        ' so three rows are deleted starting at the first data row.
        Dim FstRow As Integer = FirstRow(TblObj) : Dim RowSub As Integer = TblObj.Rows.Count - (FstRow + NewCnt)
        ' Missing rows are appended at the end with height RowHgt.
        If RowSub < 0 Then TblObj.InsertRows(TblObj.Rows.Count, RowHgt, Math.Abs(RowSub))
        If RowSub > 0 Then TblObj.DeleteRows(FstRow, Math.Abs(RowSub))
        With TblObj.TableStyle.GetObject(OpenMode.ForRead)
            If Not .IsTitleSuppressed Then
                For ColInd As Integer = 0 To TblObj.Columns.Count - 1
                    ' Title and header cells get the style's text height and background color
                    ' again after the row changes.
                    TblObj.Cells(0, ColInd).TextHeight = .TextHeight(RowType.TitleRow)
                    TblObj.Cells(0, ColInd).BackgroundColor = .BackgroundColor(RowType.TitleRow)
                Next
            End If : If Not .IsHeaderSuppressed Then
                Dim RowHed As Integer = HeaderRow(TblObj)
                For ColInd As Integer = 0 To TblObj.Columns.Count - 1
                    TblObj.Cells(RowHed, ColInd).TextHeight = .TextHeight(RowType.HeaderRow)
                    TblObj.Cells(RowHed, ColInd).BackgroundColor = .BackgroundColor(RowType.HeaderRow)
                Next
            End If
            ' The first data row is the template, and each later row copies its formatting, but
            ' not its values, along with its height.
            Dim FstCel As CellRange = CellRange.Create(TblObj, FstRow, 0, FstRow, TblObj.Columns.Count - 1)
            For RowInd As Integer = FstRow + 1 To TblObj.Rows.Count - 1
                Dim TrgCel As CellRange = CellRange.Create(TblObj, RowInd, 0, RowInd, TblObj.Columns.Count - 1)
                TblObj.CopyFrom(TblObj, TableCopyOptions.SkipValue, FstCel, TrgCel) : TblObj.Rows(RowInd).Height = TblObj.Rows(FstRow).Height
            Next : TblObj.GenerateLayout()
        End With
    End Sub

    ''' <summary>
    ''' Sets New Width And Adjusts Columns
    ''' </summary>
    ''' <param name="TblObj"></param>
    ''' <param name="NewWid"></param>
    <Extension()> Public Sub SetWidth(ByVal TblObj As Table, ByVal NewWid As Double)
        ' Only shrinks the table; a NewWid equal to or wider than the current width leaves it
        ' unchanged.
        If TblObj.Width > NewWid Then
            Dim ColLst As New List(Of Double)
            ' Shares are taken before Width changes; columns of 30 and 10 in a table 40 wide, set
            ' to 20, become 15 and 5.
            For ColInd As Integer = 0 To TblObj.Columns.Count - 1 : ColLst.Add(TblObj.Columns(ColInd).Width / TblObj.Width) : Next
            TblObj.Width = NewWid
            For ColInd As Integer = 0 To TblObj.Columns.Count - 1 : TblObj.Columns(ColInd).Width = TblObj.Width * ColLst(ColInd) : Next
        End If
    End Sub
#End Region
End Module

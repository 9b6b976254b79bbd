' Builds and adjusts AutoCAD table entities. Initialize lays out title, header and named columns
' from a list of TableColumn entries, and SetDataRowCount grows or trims the data rows and copies
' the first data row's format down. AutoSizeColumns and SetWidth fit column widths, and SetBlock
' puts a block in a cell. Row positions come from FirstRow and HeaderRow, which read only the
' style's title and header suppression flags, so they hold before those rows exist. Style objects
' are opened with ObjectId.GetObject, so calls need an active transaction.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Module SupExtTable
    ''' <summary>
    ''' Measures each cell that has text through a temporary MText, then sizes each column to its
    ''' widest cell and each row to its tallest cell, scaled by SclFac and padded by the style's
    ''' cell margins.
    ''' </summary>
    Public Sub AutoSizeColumns(TblObj As Table, Optional SclFac As Double = 1.05)
        '(SclFac): Wird der gleiche Faktor verwendet wie Micro$oft ihn für die Formatierung der Tabellengröße verwendet,
        '          so wird er einfach rechengerecht mit den Zeilen- und Spaltenhöhen verrechnet.
        'Schriftart ermitteln.
        Dim TblStyObj As TableStyle = CType(TblObj.TableStyle.GetObject(OpenMode.ForRead), TableStyle)
        'Tabellenregeneration ausschalten.
        TblObj.SuppressRegenerateTable(True)
        'Variablen instanzieren.
        Dim dblTxtHgt As Double
        Dim dblWidTxt As Double = 0
        ' Last applied text height, used as the fallback when a cell reports 0.1 or less; it
        ' carries across cells and columns and starts at 0.
        Dim dblLstColHgt As Double = 0
        ' Row heights start at 0 so that each column pass can only raise them through Math.Max.
        Dim lstRowHgt As New List(Of Double)
        Dim lstColWid As New List(Of Double)
        '--------------------------------------------------
        For RowInd = 0 To TblObj.Rows.Count - 1 : lstRowHgt.Add(0) : Next
        For ColInd = 0 To TblObj.Columns.Count - 1
            dblWidTxt = 0
            For RowInd = 0 To TblObj.Rows.Count - 1
                If IsValid(TblObj.Cells.Item(RowInd, ColInd).TextString) Then
                    Using MtxtGeo As New MText
                        dblTxtHgt = CType(TblObj.Cells.Item(RowInd, ColInd), CellRange).TextHeight.Value
                        MtxtGeo.TextHeight = CType(IIf(dblTxtHgt > 0.1, dblTxtHgt, dblLstColHgt), Double)
                        'Kontent füllen.
                        SetContents(MtxtGeo, TblObj.Cells.Item(RowInd, ColInd).TextString)
                        'Zeilenhöhe festlegen.
                        lstRowHgt(RowInd) = Math.Max(MtxtGeo.ActualHeight, lstRowHgt(RowInd))
                        dblWidTxt = Math.Max(dblWidTxt, MtxtGeo.ActualWidth)
                        dblLstColHgt = MtxtGeo.TextHeight
                    End Using
                End If
            Next
            lstColWid.Add(dblWidTxt)
        Next
        '--------------------------------------------------
        'Spaltenbreite und Zeilenhöhe festlegen.
        For ColInd = 0 To TblObj.Columns.Count - 1 : TblObj.Columns(ColInd).Width = lstColWid(ColInd) * SclFac + (TblStyObj.HorizontalCellMargin * 2) : Next
        ' Rows get six vertical margins: a height of 3 with margin 0.5 becomes 3*1.05+3 = 6.15.
        For RowInd = 0 To TblObj.Rows.Count - 1 : TblObj.Rows(RowInd).Height = lstRowHgt(RowInd) * SclFac + (TblStyObj.VerticalCellMargin * 6) : Next
        '--------------------------------------------------
        'Tabellenregeneration einschalten.
        TblObj.SuppressRegenerateTable(False)
        TblObj.GenerateLayout()
    End Sub
    ''' <summary>
    ''' Column spec for Initialize: ColNam is both the column name and the header text, ColAli 1, 2
    ''' or 3 picks top-left, top-center or top-right (other values keep the default), and ColWid
    ''' counts units of 1.25 data text heights.
    ''' </summary>
    Public Structure TableColumn
        Public ColNam As String
        Public ColAli As Integer
        Public ColWid As Integer
    End Structure
    ''' <summary>
    ''' First data row index: 0 plus one each for an unsuppressed title and an unsuppressed header,
    ''' or 0 when the style id is not valid.
    ''' </summary>
    Public Function FirstRow(TblObj As Table) As Integer
        FirstRow = 0
        Dim TblSty As ObjectId = TblObj.TableStyle
        If TblSty.IsValid Then
            Dim TblStyObj As TableStyle = CType(TblObj.TableStyle.GetObject(OpenMode.ForRead), TableStyle)
            If CBool(TblStyObj.IsTitleSuppressed) = False Then FirstRow += 1
            If CBool(TblStyObj.IsHeaderSuppressed) = False Then FirstRow += 1
        End If
    End Function
    ''' <summary>
    ''' Yields 1 with title and header shown (-1+1+1), 0 when only the title is suppressed, and -1
    ''' when the header is suppressed or the style id is not valid.
    ''' </summary>
    Public Function HeaderRow(TblObj As Table) As Integer
        HeaderRow = -1
        Dim TblSty As ObjectId = TblObj.TableStyle
        If TblSty.IsValid Then
            Dim TblStyObj As TableStyle = CType(TblObj.TableStyle.GetObject(OpenMode.ForRead), TableStyle)
            If CBool(TblStyObj.IsTitleSuppressed) = False AndAlso CBool(TblStyObj.IsHeaderSuppressed) = False Then HeaderRow += 1
            If CBool(TblStyObj.IsHeaderSuppressed) = False Then HeaderRow += 1
        End If
    End Function
    Public Sub Initialize(TblObj As Table, TitStr As String, ColLst As List(Of TableColumn))
        Dim intColCnt As Integer = 0
        TblObj.SetDatabaseDefaults(ActDbs)
        TblObj.TableStyle = ActDbs.Tablestyle
        ' Valid before any rows exist, since HeaderRow reads only the style flags.
        Dim intHdrRowInd As Integer = HeaderRow(TblObj)
        Dim TblStyObj As TableStyle = CType(TblObj.TableStyle.GetObject(OpenMode.ForRead), TableStyle)
        If Not CBool(TblStyObj.IsTitleSuppressed) Then
            TblObj.InsertRows(TblObj.Rows.Count, TblStyObj.TextHeight(RowType.TitleRow), 1)
            TblObj.Cells(0, 0).TextString = TitStr
            For colInd As Integer = 0 To TblObj.Columns.Count - 1 : CType(TblObj.Cells(0, colInd), CellRange).Alignment = CellAlignment.MiddleCenter : Next
        End If
        'Tabellen-Kopfzeile einfügen.
        If Not CBool(TblStyObj.IsHeaderSuppressed) Then TblObj.InsertRows(TblObj.Rows.Count, TblStyObj.TextHeight(RowType.HeaderRow), 1)
        Dim dblTxtHgt As Double = TblStyObj.TextHeight(RowType.DataRow)
        Dim intColMaxInd As Integer = ColLst.Count - 1
        ' Adds ColLst.Count-1 columns of width 1 at the front; the loop then fills columns from 0
        ' onward in list order.
        TblObj.InsertColumns(0, 1, intColMaxInd)
        For Each Col In ColLst
            ' Example: ColWid 10 with a data text height of 2.5 gives 10*2.5*1.25 = 31.25.
            TblObj.Columns(intColCnt).Width = Col.ColWid * dblTxtHgt * 1.25
            '--------------------------------------------------
            Select Case Col.ColAli
                Case 1 : CType(TblObj.Columns(intColCnt), CellRange).Alignment = CellAlignment.TopLeft
                Case 2 : CType(TblObj.Columns(intColCnt), CellRange).Alignment = CellAlignment.TopCenter
                Case 3 : CType(TblObj.Columns(intColCnt), CellRange).Alignment = CellAlignment.TopRight
            End Select
            '--------------------------------------------------
            TblObj.Columns(intColCnt).Name = Col.ColNam
            If intHdrRowInd > -1 Then
                TblObj.Cells(intHdrRowInd, intColCnt).Value = Col.ColNam
                CType(TblObj.Cells(intHdrRowInd, intColCnt), CellRange).Alignment = CellAlignment.MiddleCenter
            End If
            intColCnt += 1
        Next
        ' The merge happens only after all columns exist, so the title spans every one of them;
        ' the text is then written into the merged cell.
        If Not CBool(TblStyObj.IsTitleSuppressed) Then
            Dim CelRanObj As CellRange = CellRange.Create(TblObj, 0, 0, 0, intColMaxInd)
            TblObj.MergeCells(CelRanObj)
            TblObj.Cells(0, 0).TextString = TitStr
        End If
        TblObj.GenerateLayout()
    End Sub
    ''' <summary>
    ''' A BlkScl above 0 fixes the scale of the cell's first content, while 0 or below selects
    ''' auto-scale. A name that BlockRecByName does not resolve changes nothing.
    ''' </summary>
    Public Sub SetBlock(TblObj As Table, RowInd As Integer, ColInd As Integer, BlkNam As String, Optional BlkScl As Double = 0)
        Dim BlkTblRcd As BlockTableRecord = BlockRecByName(ActDbs, BlkNam, OpenMode.ForRead)
        If Not BlkTblRcd Is Nothing Then
            TblObj.Cells(RowInd, ColInd).BlockTableRecordId = BlkTblRcd.ObjectId
            If BlkScl > 0 Then
                TblObj.Cells(RowInd, ColInd).Contents(0).IsAutoScale = False
                TblObj.Cells(RowInd, ColInd).Contents(0).Scale = BlkScl
            Else
                TblObj.Cells(RowInd, ColInd).Contents(0).IsAutoScale = True
            End If
            CType(TblObj.Cells(RowInd, ColInd), CellRange).Alignment = CellAlignment.MiddleCenter
        End If
    End Sub
    Public Sub SetDataRowCount(TblObj As Table, NewCnt As Integer, Optional RowHgt As Double = 1)
        Dim intRowOS As Integer = FirstRow(TblObj)
        Dim intNewCnt As Integer = intRowOS + NewCnt
        ' Example: title and header shown give an offset of 2, so NewCnt 5 needs 7 rows. With 10
        ' rows, 3 are deleted from the top of the data block; with 4 rows, 3 rows of height RowHgt
        ' are appended.
        Dim intRowDif As Integer = TblObj.Rows.Count - intNewCnt
        If intRowDif < 0 Then
            TblObj.InsertRows(TblObj.Rows.Count, RowHgt, Math.Abs(intRowDif))
        ElseIf intRowDif > 0 Then
            TblObj.DeleteRows(intRowOS, Math.Abs(intRowDif))
        End If
        ' Title and header cells get their text height and background back from the style.
        Dim TblStyObj As TableStyle = CType(TblObj.TableStyle.GetObject(OpenMode.ForRead), TableStyle)
        If Not CBool(TblStyObj.IsTitleSuppressed) Then
            For colInd = 0 To TblObj.Columns.Count - 1
                CType(TblObj.Cells(0, colInd), CellRange).TextHeight = TblStyObj.TextHeight(RowType.TitleRow)
                CType(TblObj.Cells(0, colInd), CellRange).BackgroundColor = TblStyObj.BackgroundColor(RowType.TitleRow)
            Next
        End If
        If Not CBool(TblStyObj.IsHeaderSuppressed) Then
            Dim RowInd As Integer = HeaderRow(TblObj)
            For colInd = 0 To TblObj.Columns.Count - 1
                CType(TblObj.Cells(RowInd, colInd), CellRange).TextHeight = TblStyObj.TextHeight(RowType.HeaderRow)
                CType(TblObj.Cells(RowInd, colInd), CellRange).BackgroundColor = TblStyObj.BackgroundColor(RowType.HeaderRow)
            Next
        End If
        ' SkipValue copies only the first data row's format to each later row, keeping their
        ' values; their heights follow that row too.
        Dim MrgGeo As CellRange = CellRange.Create(TblObj, intRowOS, 0, intRowOS, TblObj.Columns.Count - 1)
        For RowInd As Integer = intRowOS + 1 To TblObj.Rows.Count - 1
            Dim CopArc As CellRange = CellRange.Create(TblObj, RowInd, 0, RowInd, TblObj.Columns.Count - 1)
            TblObj.CopyFrom(TblObj, TableCopyOptions.SkipValue, MrgGeo, CopArc)
            TblObj.Rows(RowInd).Height = TblObj.Rows(intRowOS).Height
        Next
        TblObj.GenerateLayout()
    End Sub
    ''' <summary>
    ''' Only shrinks the table: a NewWid at or above the current width does nothing.
    ''' </summary>
    Public Sub SetWidth(TblObj As Table, NewWid As Double)
        If TblObj.Width > NewWid Then
            Dim lstWidFac As New List(Of Double)
            ' Shares are taken before resizing: columns of 30 and 10 give 0.75 and 0.25, so NewWid
            ' 20 yields 15 and 5.
            For ind As Integer = 0 To TblObj.Columns.Count - 1 : lstWidFac.Add(TblObj.Columns.Item(ind).Width / TblObj.Width) : Next
            TblObj.Width = NewWid
            For ind As Integer = 0 To TblObj.Columns.Count - 1 : TblObj.Columns(ind).Width = TblObj.Width * lstWidFac(ind) : Next
        End If
    End Sub
End Module

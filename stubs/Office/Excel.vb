' Plain stand-in for Microsoft Excel as the plug-in drives it: CreateObject("Excel.Application") makes this class (the
' Visual Basic run-time finds it by its ProgId beside ToolPac.dll). It keeps a visible workbook's cells and saves each
' workbook, whenever its cells change, as tab-separated text in the temp folder (Book1.txt, Book2.txt…), the file a user
' opens. Fonts, alignment, number formats, widths and pictures are kept as given; the text file shows the values only.
Namespace Excel

    <ProgId("Excel.Application")>
    Public Class Application
        Private mScreenUpdating As Boolean = True
        Public Property Visible As Boolean
        Public Property Calculation As Integer = -4105
        Public Property Interactive As Boolean = True
        Public Property DisplayAlerts As Boolean = True
        Public Property ActiveWorkbook As Workbook
        Public ReadOnly Property Workbooks As New Workbooks(Me)

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        ' While the screen doesn't update, the workbooks are saved when it updates again.
        Public Property ScreenUpdating As Boolean
            Get
                Return mScreenUpdating
            End Get
            Set(value As Boolean)
                mScreenUpdating = value
                If value Then Workbooks.Save()
            End Set
        End Property

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return ActiveWorkbook.ActiveSheet
            End Get
        End Property

        Public ReadOnly Property Selection As Range
            Get
                Return ActiveSheet.Selection
            End Get
        End Property

        Public ReadOnly Property ActiveCell As Range
            Get
                Return ActiveSheet.ActiveCell
            End Get
        End Property

        Public ReadOnly Property Cells(RowIndex As Integer, ColumnIndex As Integer) As Range
            Get
                Return New Range(ActiveSheet, RowIndex, ColumnIndex, 1, 1)
            End Get
        End Property
    End Class

    Public Class Workbooks
        Private ReadOnly mApplication As Application
        Private ReadOnly mBooks As New List(Of Workbook)

        Friend Sub New(app As Application)
            mApplication = app
        End Sub

        ''' A new workbook, Book1, Book2… as the application numbers them, becomes the active one.
        Public Function Add() As Workbook
            Dim book As New Workbook(mApplication, "Book" & (mBooks.Count + 1))
            mBooks.Add(book)
            mApplication.ActiveWorkbook = book
            book.Save()
            Return book
        End Function

        Friend Sub Save()
            For Each book In mBooks
                book.Save()
            Next
        End Sub
    End Class

    ''' A workbook of one worksheet.
    Public Class Workbook
        Public ReadOnly Property Application As Application
        Public ReadOnly Property Name As String
        Public ReadOnly Property ActiveSheet As Worksheet

        Friend Sub New(app As Application, bookName As String)
            Application = app
            Name = bookName
            ActiveSheet = New Worksheet(Me)
        End Sub

        ''' Where the workbook is saved: its name with .txt in the temp folder.
        Public ReadOnly Property FullName As String
            Get
                Return Path.Combine(Path.GetTempPath(), Name & ".txt")
            End Get
        End Property

        Friend Sub Save()
            If Application.ScreenUpdating Then File.WriteAllText(FullName, ActiveSheet.UsedRange.TabText())
        End Sub
    End Class

    Public Class Worksheet
        ' Excel's standard row height, in points.
        Friend Const RowHeight As Double = 15
        Friend ReadOnly Workbook As Workbook
        Private ReadOnly mCells As New Dictionary(Of String, Cell)
        Private ReadOnly mColumnWidths As New Dictionary(Of Integer, Double)
        Friend ActiveCell As Range
        Friend Selection As Range
        Public ReadOnly Property Shapes As New Shapes(Me)

        Friend Sub New(book As Workbook)
            Workbook = book
            ActiveCell = New Range(Me, 1, 1, 1, 1)
            Selection = ActiveCell
        End Sub

        ''' The cell at row, column (both from 1); a cell not yet written is made empty.
        Friend Function CellAt(row As Integer, column As Integer) As Cell
            Dim key = row & "," & column
            If Not mCells.ContainsKey(key) Then mCells(key) = New Cell With {.Row = row, .Column = column}
            Return mCells(key)
        End Function

        ''' From A1 to the last row and column that hold a value.
        Friend Function UsedRange() As Range
            Dim written = mCells.Values.Where(Function(c) c.Value IsNot Nothing).ToList()
            If written.Count = 0 Then Return New Range(Me, 1, 1, 0, 0)
            Return New Range(Me, 1, 1, written.Max(Function(c) c.Row), written.Max(Function(c) c.Column))
        End Function

        ''' A column's width in characters of the standard font (8.43 when not set).
        Friend Property ColumnWidth(column As Integer) As Double
            Get
                Return If(mColumnWidths.ContainsKey(column), mColumnWidths(column), 8.43)
            End Get
            Set(value As Double)
                mColumnWidths(column) = value
            End Set
        End Property

        ''' A column's width in points: 5.25 points a character and 3.75 of margin (8.43 characters make 48 points).
        Friend Function ColumnPoints(column As Integer) As Double
            Return ColumnWidth(column) * 5.25 + 3.75
        End Function

        Public ReadOnly Property Columns As Range
            Get
                Return UsedRange()
            End Get
        End Property

        ''' Pastes the clipboard's text, its lines as rows and its tabs between cells, from the active cell on; the
        ''' pasted cells become the selection.
        Public Sub Paste()
            Dim text = Clipboard.GetText()
            If text = "" Then Throw New COMException("Paste method of Worksheet class failed: the clipboard holds no text")
            Dim lines = text.TrimEnd(ControlChars.Cr, ControlChars.Lf).Split({vbCrLf, vbLf}, StringSplitOptions.None)
            Dim width As Integer = 1
            For r As Integer = 0 To lines.Length - 1
                Dim values = lines(r).Split(ControlChars.Tab)
                For c As Integer = 0 To values.Length - 1
                    CellAt(ActiveCell.Row + r, ActiveCell.Column + c).Value = values(c)
                Next
                width = Math.Max(width, values.Length)
            Next
            Selection = New Range(Me, ActiveCell.Row, ActiveCell.Column, lines.Length, width)
            Workbook.Save()
        End Sub
    End Class

    ''' What a cell holds.
    Friend Class Cell
        Public Row, Column As Integer
        Public Value As Object
        Public NumberFormat As String = "General"
        Public HorizontalAlignment As Integer = 1
        Public WrapText As Boolean
        Public FontName As String = "Calibri"
        Public FontSize As Double = 11
        Public FontBold As Boolean
        Public FontColor As Integer
    End Class

    ''' A block of cells of a worksheet: what it reads comes from its first cell, what it is given goes to all its cells.
    Public Class Range
        Friend ReadOnly Sheet As Worksheet
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Friend ReadOnly RowCount, ColumnCount As Integer

        Friend Sub New(ws As Worksheet, firstRow As Integer, firstColumn As Integer, rows As Integer, columns As Integer)
            Sheet = ws
            Row = firstRow
            Column = firstColumn
            RowCount = rows
            ColumnCount = columns
        End Sub

        Friend ReadOnly Property First As Cell
            Get
                Return Sheet.CellAt(Row, Column)
            End Get
        End Property

        Friend Iterator Function AllCells() As IEnumerable(Of Cell)
            For r As Integer = Row To Row + RowCount - 1
                For c As Integer = Column To Column + ColumnCount - 1
                    Yield Sheet.CellAt(r, c)
                Next
            Next
        End Function

        Friend Sub ForEachCell(action As Action(Of Cell))
            For Each c In AllCells()
                action(c)
            Next
        End Sub

        ''' The cells as tab-separated text, a line a row; a value holding a tab, a line break or a quote is quoted.
        Friend Function TabText() As String
            Dim lines As New List(Of String)
            For r As Integer = Row To Row + RowCount - 1
                Dim values As New List(Of String)
                For c As Integer = Column To Column + ColumnCount - 1
                    Dim value = CStr(If(Sheet.CellAt(r, c).Value, ""))
                    If value.IndexOfAny({ControlChars.Tab, ControlChars.Cr, ControlChars.Lf, """"c}) >= 0 Then value = """" & value.Replace("""", """""") & """"
                    values.Add(value)
                Next
                lines.Add(String.Join(vbTab, values) & Environment.NewLine)
            Next
            Return String.Concat(lines)
        End Function

        ''' Makes the first cell the active cell, and the range the selection.
        Public Sub Activate()
            Sheet.ActiveCell = New Range(Sheet, Row, Column, 1, 1)
            Sheet.Selection = Me
        End Sub

        Public Property Value As Object
            Get
                Return First.Value
            End Get
            Set(value As Object)
                ForEachCell(Sub(c) c.Value = value)
                Sheet.Workbook.Save()
            End Set
        End Property

        Public Property NumberFormat As String
            Get
                Return First.NumberFormat
            End Get
            Set(value As String)
                ForEachCell(Sub(c) c.NumberFormat = value)
            End Set
        End Property

        Public Property HorizontalAlignment As Integer
            Get
                Return First.HorizontalAlignment
            End Get
            Set(value As Integer)
                ForEachCell(Sub(c) c.HorizontalAlignment = value)
            End Set
        End Property

        Public Property WrapText As Boolean
            Get
                Return First.WrapText
            End Get
            Set(value As Boolean)
                ForEachCell(Sub(c) c.WrapText = value)
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        ''' The first column's width in characters; setting it sets every column of the range.
        Public Property ColumnWidth As Double
            Get
                Return Sheet.ColumnWidth(Column)
            End Get
            Set(value As Double)
                For c As Integer = Column To Column + ColumnCount - 1
                    Sheet.ColumnWidth(c) = value
                Next
            End Set
        End Property

        ''' Distance in points from the sheet's left edge.
        Public ReadOnly Property Left As Double
            Get
                Return Enumerable.Range(1, Column - 1).Sum(Function(c) Sheet.ColumnPoints(c))
            End Get
        End Property

        ''' Distance in points from the sheet's top.
        Public ReadOnly Property Top As Double
            Get
                Return (Row - 1) * Worksheet.RowHeight
            End Get
        End Property

        Public ReadOnly Property Width As Double
            Get
                Return Enumerable.Range(Column, ColumnCount).Sum(Function(c) Sheet.ColumnPoints(c))
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return Me
            End Get
        End Property

        ''' Each column of the range gets the width of its longest line of text in the range; a column with no text keeps its width.
        Public Sub AutoFit()
            For c As Integer = Column To Column + ColumnCount - 1
                Dim col = c
                Dim longest = AllCells().Where(Function(cell) cell.Column = col AndAlso cell.Value IsNot Nothing).
                    SelectMany(Function(cell) CStr(cell.Value).Split({vbCrLf, vbLf}, StringSplitOptions.None)).
                    Select(Function(line) line.Length).DefaultIfEmpty(0).Max()
                If longest > 0 Then Sheet.ColumnWidth(c) = longest
            Next
        End Sub

        ''' Puts the range's cells on the clipboard as tab-separated text.
        Public Sub Copy()
            Clipboard.SetText(TabText())
        End Sub
    End Class

    ''' The font of a range's cells.
    Public Class Font
        Private ReadOnly mRange As Range

        Friend Sub New(owner As Range)
            mRange = owner
        End Sub

        Public Property Name As String
            Get
                Return mRange.First.FontName
            End Get
            Set(value As String)
                mRange.ForEachCell(Sub(c) c.FontName = value)
            End Set
        End Property

        Public Property Size As Double
            Get
                Return mRange.First.FontSize
            End Get
            Set(value As Double)
                mRange.ForEachCell(Sub(c) c.FontSize = value)
            End Set
        End Property

        Public Property Bold As Boolean
            Get
                Return mRange.First.FontBold
            End Get
            Set(value As Boolean)
                mRange.ForEachCell(Sub(c) c.FontBold = value)
            End Set
        End Property

        ''' The colour as an RGB integer (red in the low byte).
        Public Property Color As Integer
            Get
                Return mRange.First.FontColor
            End Get
            Set(value As Integer)
                mRange.ForEachCell(Sub(c) c.FontColor = value)
            End Set
        End Property
    End Class

    ''' The pictures on a worksheet.
    Public Class Shapes
        Private ReadOnly mSheet As Worksheet
        Private ReadOnly mShapes As New List(Of Shape)

        Friend Sub New(ws As Worksheet)
            mSheet = ws
        End Sub

        ''' Keeps a copy of the picture file beside the workbook's file (Book1 Picture 1.bmp…), placed as given in points.
        Public Function AddPicture(Filename As String, LinkToFile As Boolean, SaveWithDocument As Boolean, Left As Double, Top As Double, Width As Double, Height As Double) As Shape
            Dim picture As New Shape With {.Name = "Picture " & (mShapes.Count + 1), .Left = Left, .Top = Top, .Width = Width, .Height = Height}
            picture.FullName = Path.Combine(Path.GetTempPath(), mSheet.Workbook.Name & " " & picture.Name & Path.GetExtension(Filename))
            File.Copy(Filename, picture.FullName, True)
            mShapes.Add(picture)
            Return picture
        End Function
    End Class

    Public Class Shape
        Public Property Name As String
        Public Property FullName As String
        Public Property Left As Double
        Public Property Top As Double
        Public Property Width As Double
        Public Property Height As Double
    End Class

End Namespace

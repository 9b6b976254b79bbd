' Plain stand-in for Microsoft Word as the plug-in drives it: CreateObject("Word.Application") makes this class (the
' Visual Basic run-time finds it by its ProgId beside ToolPac.dll). It keeps a visible document's pasted text and tables
' and saves each document, whenever it changes, as plain text in the temp folder (Document1.txt, Document2.txt…), the
' file a user opens; a table is saved as Word saves one as plain text: a line a row, its cells separated by tabs.
' Fonts, borders and pictures are kept as given; the text file shows the text only.
Namespace Word

    <ProgId("Word.Application")>
    Public Class Application
        Public Property Visible As Boolean
        Public Property ActiveDocument As Document
        Public ReadOnly Property Documents As New Documents(Me)

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Selection As Selection
            Get
                Return ActiveDocument.Selection
            End Get
        End Property
    End Class

    Public Class Documents
        Private ReadOnly mApplication As Application
        Private mCount As Integer

        Friend Sub New(app As Application)
            mApplication = app
        End Sub

        ''' A new empty document, Document1, Document2… as the application numbers them, becomes the active one.
        Public Function Add() As Document
            mCount += 1
            Dim doc As New Document("Document" & mCount)
            mApplication.ActiveDocument = doc
            doc.Save()
            Return doc
        End Function
    End Class

    ''' A document: its parts in order (pasted text and tables) and the insertion point that the selection stands at.
    Public Class Document
        Private ReadOnly mParts As New List(Of Object)
        Public ReadOnly Property Name As String
        Public ReadOnly Property Tables As New Tables(Me)
        Public ReadOnly Property InlineShapes As New InlineShapes(Me)
        Friend ReadOnly Selection As New Selection(Me)

        Friend Sub New(docName As String)
            Name = docName
        End Sub

        ''' Where the document is saved: its name with .txt in the temp folder.
        Public ReadOnly Property FullName As String
            Get
                Return Path.Combine(Path.GetTempPath(), Name & ".txt")
            End Get
        End Property

        ''' Puts a part (text or a table) at an insertion point; the selection stays after what it stood after.
        Friend Sub Insert(position As Integer, part As Object)
            mParts.Insert(position, part)
            If position <= Selection.Position Then Selection.Position += 1
            Save()
        End Sub

        Friend Sub Save()
            File.WriteAllText(FullName, String.Concat(mParts.Select(Function(p) If(TypeOf p Is Table, DirectCast(p, Table).Text(), CStr(p)))))
        End Sub
    End Class

    ''' The selection: an insertion point between the document's parts, with the font of what is typed there.
    Public Class Selection
        Private ReadOnly mDocument As Document
        Friend Position As Integer
        Public ReadOnly Property Font As New Font()

        Friend Sub New(doc As Document)
            mDocument = doc
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return New Range(mDocument, Position)
            End Get
        End Property

        ''' Direction 1 collapses to the start, 0 to the end; the stand-in's selection spans nothing, so it stays.
        Public Sub Collapse(Optional Direction As Integer = 1)
        End Sub

        ''' Inserts the clipboard's text at the insertion point.
        Public Sub Paste()
            Dim text = Clipboard.GetText()
            If text = "" Then Throw New COMException("This method or property is not available because the Clipboard is empty or not valid.")
            mDocument.Insert(Position, text)
        End Sub
    End Class

    ''' A place in a document: an insertion point, or a table cell that holds its text.
    Public Class Range
        Private ReadOnly mDocument As Document
        Private mText As String = ""
        Friend ReadOnly Position As Integer
        Public ReadOnly Property Font As New Font()

        Friend Sub New(doc As Document, at As Integer)
            mDocument = doc
            Position = at
        End Sub

        Public Property Text As String
            Get
                Return mText
            End Get
            Set(value As String)
                mText = value
                mDocument.Save()
            End Set
        End Property
    End Class

    Public Class Font
        Public Property Name As String = "Calibri"
        Public Property Size As Single = 11
        Public Property Bold As Boolean
        ''' The colour as an RGB integer (red in the low byte).
        Public Property Color As Integer
    End Class

    Public Class Tables
        Private ReadOnly mDocument As Document

        Friend Sub New(doc As Document)
            mDocument = doc
        End Sub

        ''' A new table of empty cells at the range's insertion point.
        Public Function Add(Range As Range, NumRows As Integer, NumColumns As Integer, Optional DefaultTableBehavior As Object = Nothing, Optional AutoFitBehavior As Object = Nothing) As Table
            Dim tbl As New Table(mDocument, NumRows, NumColumns)
            mDocument.Insert(Range.Position, tbl)
            Return tbl
        End Function
    End Class

    Public Class Table
        Private ReadOnly mCells As Cell(,)
        Public ReadOnly Property Borders As New Borders()
        Public ReadOnly Property Columns As New Columns()

        Friend Sub New(doc As Document, rows As Integer, columns As Integer)
            ReDim mCells(rows - 1, columns - 1)
            For r As Integer = 0 To rows - 1
                For c As Integer = 0 To columns - 1
                    mCells(r, c) = New Cell(New Range(doc, -1))
                Next
            Next
        End Sub

        ''' The cell at row, column (both from 1).
        Public Function Cell(Row As Integer, Column As Integer) As Cell
            Return mCells(Row - 1, Column - 1)
        End Function

        ''' A line a row, its cells' texts separated by tabs.
        Friend Function Text() As String
            Dim lines As New List(Of String)
            For r As Integer = 0 To mCells.GetLength(0) - 1
                Dim row = r
                lines.Add(String.Join(vbTab, Enumerable.Range(0, mCells.GetLength(1)).Select(Function(c) mCells(row, c).Range.Text)) & Environment.NewLine)
            Next
            Return String.Concat(lines)
        End Function
    End Class

    Public Class Cell
        Public ReadOnly Property Range As Range

        Friend Sub New(cellRange As Range)
            Range = cellRange
        End Sub
    End Class

    ''' Line styles of a table's borders (1 is a single line).
    Public Class Borders
        Public Property InsideLineStyle As Integer
        Public Property OutsideLineStyle As Integer
    End Class

    Public Class Columns
        ''' Widths fit their text as it shows: a text file has no column widths, so nothing changes.
        Public Sub AutoFit()
        End Sub
    End Class

    ''' The pictures in a document's text.
    Public Class InlineShapes
        Private ReadOnly mDocument As Document
        Private mCount As Integer

        Friend Sub New(doc As Document)
            mDocument = doc
        End Sub

        ''' Keeps a copy of the picture file beside the document's file (Document1 Picture 1.bmp…); returns its path.
        Public Function AddPicture(FileName As String, Optional LinkToFile As Object = Nothing, Optional SaveWithDocument As Object = Nothing, Optional Range As Object = Nothing) As String
            mCount += 1
            Dim copy = Path.Combine(Path.GetTempPath(), mDocument.Name & " Picture " & mCount & Path.GetExtension(FileName))
            File.Copy(FileName, copy, True)
            Return copy
        End Function
    End Class

End Namespace

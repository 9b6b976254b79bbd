Imports Teigha.DatabaseServices
Imports ToolPac

''' Jobs that run through the grid and face helpers (SupExtDataGrid, SupExtFace).
Public Class GridFaceHelperTests

    <Fact>
    Public Sub TblExpFilKeepsTheFirstRowOfATableStyleWithoutTitle()
        ' CellTexts fill row by row, giving Name,Qty then bolt,4 then nut,12.
        Using s As New HostSession({"Table|52||Layer=0|Position=0,0,0|NumRows=3|NumColumns=2|RowHeights=1;1;1|ColumnWidths=5;5|CellTexts=Name;Qty;bolt;4;nut;12"}, "52")
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' With the title suppressed on the database's current table style, row 0 is no
                ' title row, so the export must write it as the first data line.
                DirectCast(tr.GetObject(s.Database.Tablestyle, OpenMode.ForWrite), TableStyle).IsTitleSuppressed = True
                tr.Commit()
            End Using
            Dim file = Path.Combine(s.Folder, "parts.csv")
            DialogAnswers.RunAnswering(Sub() TblCmdUtils.ExportTo(TblCmdUtils.TblPrcFmt.File), file)
            Assert.Equal({"Name,Qty", "bolt,4", "nut,12"}, IO.File.ReadAllLines(file))
        End Using
    End Sub

    <Fact>
    Public Sub TblExpFilWritesACellWithAnAmpersandAsReadableXml()
        Using s As New HostSession({"Table|52||Layer=0|Position=0,0,0|NumRows=3|NumColumns=1|RowHeights=1;1;1|ColumnWidths=5|CellTexts=Parts;Name;nut & bolt"}, "52")
            Dim file = Path.Combine(s.Folder, "parts.xml")
            ' The answered path's extension is all that differs from the CSV export above, and
            ' here it yields XML.
            DialogAnswers.RunAnswering(Sub() TblCmdUtils.ExportTo(TblCmdUtils.TblPrcFmt.File), file)
            ' XDocument.Load throws on a bare ampersand, and Value returns the text unescaped.
            Assert.Equal("nut & bolt", Xml.Linq.XDocument.Load(file).Root.Element("RowData").Elements().First().Value)
        End Using
    End Sub

    ' a stored triangle: the second corner repeats the first
    <Fact>
    Public Sub SurFacConSubdividesATriangleFace()
        Using s As New HostSession({"Face|A2||Vertices=0,0,0;0,0,0;10,0,0;10,10,0"}, "subdiVide", "A2", "2")
            Run("FacCmdUtils", "FaceCmds")
            ' The count covers every face in model space after the command, including the original
            ' if it was not erased.
            Assert.Equal(5, ModelSpace(s.Database).OfType(Of Face)().Count())
        End Using
    End Sub
End Class

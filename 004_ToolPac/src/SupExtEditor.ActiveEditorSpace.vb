' Gives the active document's editor and opens its current space for reading; ActSpc goes through
' ActEdt, so both need an open active document.
Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.Colors

Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.AutoCAD.Geometry

Partial Public Module SupExtEditor
    Public Function ActEdt() As Editor
        Return Application.DocumentManager.MdiActiveDocument.Editor
    End Function
    Public Function ActSpc() As BlockTableRecord
        ' ObjectId.GetObject opens through the top transaction, so callers must have one started.
        Return DirectCast(
            ActEdt().Document.Database.CurrentSpaceId.GetObject(OpenMode.ForRead),
            BlockTableRecord)
    End Function
End Module

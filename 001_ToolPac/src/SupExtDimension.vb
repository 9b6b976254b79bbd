' Looks through the entities of a dimension's block, opening each for read, and returns the first
' whose runtime type name is exactly MText, or Nothing when there is none.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime

Public Module SupExtDimension
    <Runtime.CompilerServices.Extension()> _
    Public Function Mtext(ByVal DimObj As Dimension) As MText
        Dim AcBlkTblRec As BlockTableRecord
        Dim AcBlkTblRecId As ObjectId
        Dim AcEntObj As Entity

        'get mtext
        Dim DimMtx As MText = Nothing
        AcBlkTblRec = DimObj.DimBlockId.GetObject(OpenMode.ForRead)
        For Each AcBlkTblRecId In AcBlkTblRec
            AcEntObj = AcBlkTblRecId.GetObject(OpenMode.ForRead)
            If AcEntObj.GetType.Name = "MText" Then DimMtx = AcEntObj : Exit For
        Next
        Return DimMtx
    End Function
End Module

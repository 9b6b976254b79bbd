' Searches a dimension's block record for the first entity whose runtime type name is exactly
' MText and returns it read-only, or returns Nothing when none exists.
Imports Teigha.DatabaseServices

Public Module SupExtDimension
    '
    Public Function Mtext(ByVal DimObj As Dimension) As MText
        Mtext = Nothing
        Dim RcsBtr As BlockTableRecord = CType(DimObj.DimBlockId.GetObject(OpenMode.ForRead), BlockTableRecord)
        For Each EleId As ObjectId In RcsBtr
            Dim ObjOne As Entity = CType(EleId.GetObject(OpenMode.ForRead), Entity)
            If ObjOne.GetType.Name = "MText" Then
                Mtext = CType(ObjOne, MText)
                Exit For
            End If
        Next
    End Function
    '
End Module

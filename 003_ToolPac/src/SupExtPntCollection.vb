' Converts between point collections and generic lists, and drops Z to turn 3D collections into 2D
' ones.
Imports Autodesk.AutoCAD.Geometry

Public Module SupExtPntCollection

    Public Function ToCollection(ChkLst As List(Of Point3d)) As Point3dCollection
        '====================================================================================================

        If ChkLst.Count > 0 Then
            Return New Point3dCollection(ChkLst.ToArray)
        Else
            Return New Point3dCollection
        End If

    End Function
    Public Function To2D(ChkCol As Point3dCollection) As Point2dCollection
        Dim RtnCol As Point2dCollection
        Dim NxtPnt As New Point3d
        '====================================================================================================

        RtnCol = New Point2dCollection

        For Each NxtPnt In ChkCol
            ' Points differing only in Z become identical here.
            RtnCol.Add(New Point2d(NxtPnt.X, NxtPnt.Y))
        Next

        Return RtnCol

    End Function
    Public Function ToList(ChkCol As Point2dCollection) As List(Of Point2d)
        Return New List(Of Point2d)(ChkCol.ToArray)

    End Function
    Public Function ToList3D(ChkCol As Point3dCollection) As List(Of Point3d)
        Dim RtnLst As New List(Of Point3d)
        Dim AddPnt As New Point3d
        '====================================================================================================

        For Each AddPnt In ChkCol
            RtnLst.Add(AddPnt)
        Next
        Return RtnLst
    End Function

End Module

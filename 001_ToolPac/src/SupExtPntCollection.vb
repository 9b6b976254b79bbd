#Region "Imports"
Imports System.Runtime.CompilerServices
Imports Teigha.Geometry
#End Region
''' <summary>
''' Conversions between point lists and point collections.
''' </summary>
Public Module SupExtPntCollection

#Region "Create"

    ''' <summary>
    ''' The list must not be Nothing, because its Count is read before any check.
    ''' </summary>
    <Extension()> _
       Public Function ToCollection(ByVal ChkLst As List(Of Point3d)) As Teigha.Geometry.Point3dCollection
        ' An empty list gives an empty collection, never Nothing.
        If ChkLst.Count > 0 Then
            ' Points go through an array, so the collection keeps the list's order.
            Return New Teigha.Geometry.Point3dCollection(ChkLst.ToArray)
        Else
            Return New Teigha.Geometry.Point3dCollection
        End If
    End Function

    <Extension()> _
    Public Function To2D(ByVal ChkCol As Point3dCollection) As Point2dCollection
        ' Z is dropped.
        To2D = New Point2dCollection
        ' Points are added in the collection's order, so index i of the result matches index i of
        ' the input; for example, (1, 2, 5) becomes (1, 2).
        For Each PrcPnt As Point3d In ChkCol
            To2D.Add(New Point2d(PrcPnt.X, PrcPnt.Y))
        Next
    End Function

    <Extension()> _
    Public Function ToList(ByVal ChkCol As Teigha.Geometry.Point2dCollection) As List(Of Teigha.Geometry.Point2d)
        ' The list is filled from an array of the collection, so order is kept.
        Return New List(Of Point2d)(ChkCol.ToArray)
    End Function

    <Extension()> _
    Public Function ToList3D(ByVal ChkCol As Teigha.Geometry.Point3dCollection) As List(Of Teigha.Geometry.Point3d)
        'Point3dCollection.ToList3D
        ToList3D = New List(Of Teigha.Geometry.Point3d)
        'Add Items
        For Each PrcPnt As Point3d In ChkCol
            ' Each point is added in enumeration order; an empty collection yields an empty list.
            ToList3D.Add(PrcPnt)
        Next
    End Function

#End Region

End Module

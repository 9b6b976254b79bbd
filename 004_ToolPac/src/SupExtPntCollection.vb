Imports Autodesk.AutoCAD.Geometry
''' <summary>
''' Conversions between point lists and point collections. Each returns a new container and leaves
''' its input unchanged.
''' </summary>
Public Module SupExtPntCollection
    ''' <summary>
    ''' Convert 3D point list to 3D point collection
    ''' </summary>
    ''' <param name="ChkLst">List of 3D points</param>
    ''' <returns>3d Point Collection</returns>
    ''' <remarks>Convert a point list to a point collection</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function ToCollection(ByVal ChkLst As List(Of Point3d)) As Point3dCollection
        ' An empty list still gives a new, empty collection rather than Nothing.
        If ChkLst.Count > 0 Then
            Return New Point3dCollection(ChkLst.ToArray)
        Else
            Return New Point3dCollection
        End If
    End Function
    ''' <summary>
    ''' Convert 3D point Collection to 2D point Collection
    ''' </summary>
    ''' <param name="ChkCol">3D Point collection</param>
    ''' <returns>2D point collection</returns>
    ''' <remarks>Convert point collection into a 2D point collection</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function To2D(ByVal ChkCol As Point3dCollection) As Point2dCollection
        'Create new collection
        Dim PntLst As New Point2dCollection
        ' Only Z is dropped and order is kept, so points that differ only in Z become equal 2D
        ' points.
        For Each CurPt As Point3d In ChkCol
            'Add flat point
            PntLst.Add(New Point2d(CurPt.X, CurPt.Y))
        Next
        'Return the flat collection
        Return PntLst
    End Function
    ''' <summary>
    ''' Convert 2D point collection to 2D point list
    ''' </summary>
    ''' <param name="ChkCol">2D point collection</param>
    ''' <returns>2D point list</returns>
    ''' <remarks>Convert point collection into a 2D point list</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function ToList(ByVal ChkCol As Point2dCollection) As List(Of Point2d)
        Return New List(Of Point2d)(ChkCol.ToArray)
    End Function
    ''' <summary>
    ''' Convert 3D point collection to 3D point list
    ''' </summary>
    ''' <param name="ChkCol">3D point collection</param>
    ''' <returns>3D Point list</returns>
    ''' <remarks>Convert point collection to point list</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function ToList3D(ByVal ChkCol As Point3dCollection) As List(Of Point3d)
        'Create new list
        Dim PntLst As New List(Of Point3d)
        For Each CurPt As Point3d In ChkCol
            'Add point
            PntLst.Add(CurPt)
        Next
        'Return the list
        Return PntLst
    End Function
End Module

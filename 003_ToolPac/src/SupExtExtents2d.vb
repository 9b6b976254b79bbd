' Helpers that treat an AutoCAD Extents2d rectangle as a midpoint, four corners, a containment
' test, a width and a height, each working only from MinPoint and MaxPoint.
Imports Autodesk.AutoCAD.Geometry, Autodesk.AutoCAD.DatabaseServices

Public Module SupExtExtents2d
    ''' <summary>
    ''' Each coordinate is the minimum plus half the span on that axis, so X from 2 to 10 gives 6.
    ''' </summary>
    Public Function Center(ByVal WrkExt As Extents2d) As Point2d
        Dim PntLoc As Double, PntMin As Double, PntMax As Double, PntVal As Point2d
        PntMin = WrkExt.MinPoint.Y : PntMax = WrkExt.MaxPoint.Y
        PntLoc = PntMin + (PntMax - WrkExt.MinPoint.Y) / 2
        PntMin = WrkExt.MinPoint.X
        PntVal = New Point2d(PntMin + (WrkExt.MaxPoint.X - WrkExt.MinPoint.X) / 2, PntLoc)
        Return PntVal
    End Function
    ''' <summary>
    ''' The corners run clockwise from the lower-left: (min,min), (min,max), (max,max), (max,min).
    ''' </summary>
    Public Function Corners(ByVal WrkExt As Extents2d) As List(Of Point2d)
        Dim CnrLst As New List(Of Point2d)
        CnrLst.Add(New Point2d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y))
        CnrLst.Add(New Point2d(WrkExt.MinPoint.X, WrkExt.MaxPoint.Y))
        CnrLst.Add(New Point2d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y))
        CnrLst.Add(New Point2d(WrkExt.MaxPoint.X, WrkExt.MinPoint.Y))
        Return CnrLst
    End Function
    ''' <summary>
    ''' All bounds are inclusive, so a point lying on an edge or a corner counts as enclosed.
    ''' </summary>
    Public Function Encloses(ByVal WrkExt As Extents2d, ByVal ChkPnt As Point2d) As Boolean
        Dim IsEncld As Boolean = False
        If ChkPnt.X >= WrkExt.MinPoint.X Then
            If ChkPnt.X <= WrkExt.MaxPoint.X Then
                If ChkPnt.Y >= WrkExt.MinPoint.Y Then
                    If ChkPnt.Y <= WrkExt.MaxPoint.Y Then
                        IsEncld = True
                    End If
                End If
            End If
        End If
        Return IsEncld
    End Function
    Public Function Height(ByVal WrkExt As Extents2d) As Double
        Return WrkExt.MaxPoint.Y - WrkExt.MinPoint.Y
    End Function
    Public Function Width(ByVal WrkExt As Extents2d) As Double
        Return WrkExt.MaxPoint.X - WrkExt.MinPoint.X
    End Function
End Module

' Helpers for 2D extents structures: AddPoint widens a box in place to take in a point, and the
' other members read a box without changing it, giving its midpoint, its four plan corners,
' whether a point lies inside it, and its width and height.
#Region "Namespaces"
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
#End Region

Public Module SupExtExtents2d

#Region "Subs"
    ''' <summary>
    ''' Extents2d is a structure, so the widened box is written back through ByRef. Each axis keeps
    ''' the smaller minimum and the larger maximum, e.g. box (0,0)-(10,5) plus point (12,-1) becomes
    ''' (0,-1)-(12,5).
    ''' </summary>
    Public Sub AddPoint(ByRef WrkExt As Extents2d, ByVal AddPnt As Point2d)
        Dim WrkMinX As Double = Math.Min(WrkExt.MinPoint.X, AddPnt.X)
        Dim WrkMinY As Double = Math.Min(WrkExt.MinPoint.Y, AddPnt.Y)
        Dim WrkMaxX As Double = Math.Max(WrkExt.MaxPoint.X, AddPnt.X)
        Dim WrkMaxY As Double = Math.Max(WrkExt.MaxPoint.Y, AddPnt.Y)
        WrkExt = New Extents2d(WrkMinX, WrkMinY, WrkMaxX, WrkMaxY)
    End Sub
#End Region

#Region "Functions"

    Public Function Center(ByVal WrkExt As Extents2d) As Point2d

        Dim WrkY As Double = WrkExt.MinPoint.Y + (WrkExt.MaxPoint.Y - WrkExt.MinPoint.Y) * 0.5
        Dim WrkX As Double = WrkExt.MinPoint.X + (WrkExt.MaxPoint.X - WrkExt.MinPoint.X) * 0.5
        Return New Point2d(WrkX, WrkY)

    End Function

    ''' <summary>
    ''' Corners run clockwise from lower-left: lower-left, upper-left, upper-right, lower-right.
    ''' </summary>
    Public Function Corners(ByVal WrkExt As Extents2d) As List(Of Point2d)

        Corners = New List(Of Point2d)
        Corners.Add(New Point2d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y))
        Corners.Add(New Point2d(WrkExt.MinPoint.X, WrkExt.MaxPoint.Y))
        Corners.Add(New Point2d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y))
        Corners.Add(New Point2d(WrkExt.MaxPoint.X, WrkExt.MinPoint.Y))

    End Function

    ''' <summary>
    ''' Bounds are inclusive, so a point lying on an edge or a corner counts as enclosed.
    ''' </summary>
    Public Function Encloses(ByVal WrkExt As Extents2d, ByVal ChkPnt As Point2d) As Boolean
        Encloses = False
        If ChkPnt.X >= WrkExt.MinPoint.X Then
            If ChkPnt.X <= WrkExt.MaxPoint.X Then
                If ChkPnt.Y >= WrkExt.MinPoint.Y Then
                    If ChkPnt.Y <= WrkExt.MaxPoint.Y Then
                        Encloses = True
                    End If
                End If
            End If
        End If
        Return Encloses
    End Function

    Public Function Height(ByVal WrkExt As Extents2d) As Double
        Return WrkExt.MaxPoint.Y - WrkExt.MinPoint.Y
    End Function

    Public Function Width(ByVal WrkExt As Extents2d) As Double
        Return WrkExt.MaxPoint.X - WrkExt.MinPoint.X
    End Function
#End Region

End Module

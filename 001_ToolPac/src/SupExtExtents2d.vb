' Extension methods on Teigha's Extents2d that derive plan measurements from MinPoint and
' MaxPoint: the midpoint, the four corners, the X and Y spans, and an inclusive point-in-box test.
' Each method reads only those two points and returns a new value without changing the extents.
Imports System.Runtime.CompilerServices
Imports Teigha.Geometry
Imports Teigha.DatabaseServices

Public Module SupExtExtents2d
    ''' <summary>
    ''' Midpoint on each axis is the min plus half the span; for X from 2 to 8 that is 2 + 6 * 0.5 =
    ''' 5.
    ''' </summary>
    <Extension()>
    Public Function Center(ByVal WrkExt As Extents2d) As Point2d
        Dim TmpY As Double = WrkExt.MinPoint.Y + (WrkExt.MaxPoint.Y - WrkExt.MinPoint.Y) * 0.5
        Dim TmpX As Double = WrkExt.MinPoint.X + (WrkExt.MaxPoint.X - WrkExt.MinPoint.X) * 0.5
        Return New Point2d(TmpX, TmpY)
    End Function
    <Extension()>
    Public Function Corners(ByVal WrkExt As Extents2d) As List(Of Point2d)
        '   Schema:  LL, UL, UR, LR
        Dim RtnVal As New List(Of Point2d)
        RtnVal.Add(New Point2d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y))
        RtnVal.Add(New Point2d(WrkExt.MinPoint.X, WrkExt.MaxPoint.Y))
        RtnVal.Add(New Point2d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y))
        RtnVal.Add(New Point2d(WrkExt.MaxPoint.X, WrkExt.MinPoint.Y))
        Corners = RtnVal
    End Function
    <Extension()>
    Public Function Encloses(ByVal WrkExt As Extents2d, ChkPnt As Point2d) As Boolean
        Encloses = False
        ' Bounds are inclusive, so a point exactly on an edge passes; any coordinate outside its
        ' range leaves the False already assigned.
        If ChkPnt.X < WrkExt.MinPoint.X Then : Exit Function
        ElseIf ChkPnt.X > WrkExt.MaxPoint.X Then : Exit Function
        ElseIf ChkPnt.Y < WrkExt.MinPoint.Y Then : Exit Function
        ElseIf ChkPnt.Y > WrkExt.MaxPoint.Y Then : Exit Function
        End If
        Encloses = True
    End Function
    <Extension()>
    Public Function Height(ByVal WrkExt As Extents2d) As Double
        Return WrkExt.MaxPoint.Y - WrkExt.MinPoint.Y
    End Function
    <Extension()>
    Public Function Width(ByVal WrkExt As Extents2d) As Double
        Return WrkExt.MaxPoint.X - WrkExt.MinPoint.X
    End Function
End Module

' Extension methods on Teigha's Extents3d for measurements, corner lists, containment and overlap
' tests, and edits of single bounds. Most functions build their answer from MinPoint and MaxPoint
' and return new values, while AddPoints and the SetMin/SetMax subs take the extents ByRef so the
' caller's variable is changed. Overlaps and Filter work in plan through the point form of
' Encloses with elevation ignored, and the extents form of Encloses tests the eight corners listed
' by Points3D. Width, Height and Depth feed Aspect, Area2D and the tic length in CornerTics.
Imports System.Runtime.CompilerServices
Imports Teigha.Geometry
Imports Teigha.DatabaseServices

Public Module SupExtExtents3d
    ''' <summary>
    ''' Grows the box to cover each point in PntLst; ByRef makes the caller's extents receive the
    ''' result rather than a local one.
    ''' </summary>
    <Extension()>
    Public Sub AddPoints(ByRef WrkExt As Extents3d, ByVal PntLst As List(Of Point3d))
        For Each IterPnt In PntLst
            WrkExt.AddPoint(IterPnt)
        Next
    End Sub
    ''' <summary>
    ''' Ratio of X span to Y span: a box 20 wide and 5 tall gives 4, while a zero height gives
    ''' Infinity, or NaN when the width is zero too.
    ''' </summary>
    <Extension()>
    Public Function Aspect(ByVal WrkExt As Extents3d) As Double
        Return Width(WrkExt) / Height(WrkExt)
    End Function
    ''' <summary>
    ''' Plan area from the X and Y spans only; Z plays no part.
    ''' </summary>
    <Extension()>
    Public Function Area2D(ByVal WrkExt As Extents3d) As Double
        Return Width(WrkExt) * Height(WrkExt)
    End Function
    ''' <summary>
    ''' Midpoint on all three axes, each found as the min plus half of that axis's span.
    ''' </summary>
    <Extension()>
    Public Function Center(ByVal WrkExt As Extents3d) As Point3d
        Dim TmpX As Double
        Dim TmpY As Double
        Dim TmpZ As Double
        TmpY = WrkExt.MinPoint.Y + (WrkExt.MaxPoint.Y - WrkExt.MinPoint.Y) * 0.5
        TmpX = WrkExt.MinPoint.X + (WrkExt.MaxPoint.X - WrkExt.MinPoint.X) * 0.5
        TmpZ = WrkExt.MinPoint.Z + (WrkExt.MaxPoint.Z - WrkExt.MinPoint.Z) * 0.5
        Return New Point3d(TmpX, TmpY, TmpZ)
    End Function
    ''' <summary>
    ''' Builds three short segments at each of the eight box corners, 24 in all, ordered LL-low,
    ''' LL-high, UL-low, UL-high, UR-low, UR-high, LR-low, LR-high. The direction helper chosen per
    ''' axis follows the corner's side: East at MinX and West at MaxX, North at MinY and South at
    ''' MaxY, Up at MinZ and Down at MaxZ.
    ''' </summary>
    <Extension()>
    Public Function CornerTics(ByVal WrkExt As Extents3d) As List(Of Segment)
        Dim WrkPnt As Point3d
        Dim RtnVal As New List(Of Segment)
        Dim Dimens As New List(Of Double)
        Dimens.Add(Height(WrkExt))
        Dimens.Add(Width(WrkExt))
        Dimens.Add(Depth(WrkExt))
        ' One tic length is found from height, width and depth with the factor 0.1 through the
        ' SupGenDouble helpers and shared by all 24 segments.
        Dim TicLen As Double = SupGenDouble.MultiplyBy(SupGenDouble.Minimum(Dimens), 0.1)
        '   Corners at X-Y MinPoints
        WrkPnt = New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, WrkExt.MinPoint.Z)
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.North(WrkPnt, TicLen)))
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.East(WrkPnt, TicLen)))
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.Up(WrkPnt, TicLen)))
        WrkPnt = New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, WrkExt.MaxPoint.Z)
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.North(WrkPnt, TicLen)))
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.East(WrkPnt, TicLen)))
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.Down(WrkPnt, TicLen)))
        '   Corners at X MinPoint, Y MaxPoint
        WrkPnt = New Point3d(WrkExt.MinPoint.X, WrkExt.MaxPoint.Y, WrkExt.MinPoint.Z)
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.East(WrkPnt, TicLen)))
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.South(WrkPnt, TicLen)))
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.Up(WrkPnt, TicLen)))
        WrkPnt = New Point3d(WrkExt.MinPoint.X, WrkExt.MaxPoint.Y, WrkExt.MaxPoint.Z)
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.East(WrkPnt, TicLen)))
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.South(WrkPnt, TicLen)))
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.Down(WrkPnt, TicLen)))
        '   Corner at X-Y MaxPoints, Z MinPoint
        WrkPnt = New Point3d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y, WrkExt.MinPoint.Z)
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.West(WrkPnt, TicLen)))
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.South(WrkPnt, TicLen)))
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.Up(WrkPnt, TicLen)))
        '   Corner at X-Y MaxPoints, Z MaxPoint
        WrkPnt = New Point3d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y, WrkExt.MaxPoint.Z)
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.West(WrkPnt, TicLen)))
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.South(WrkPnt, TicLen)))
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.Down(WrkPnt, TicLen)))
        '   Corner at X MaxPoint, Y-Z MinPoints
        WrkPnt = New Point3d(WrkExt.MaxPoint.X, WrkExt.MinPoint.Y, WrkExt.MinPoint.Z)
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.West(WrkPnt, TicLen)))
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.North(WrkPnt, TicLen)))
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.Up(WrkPnt, TicLen)))
        '   Corner at X MaxPoint, Y MinPoint, Z MaxPoint
        WrkPnt = New Point3d(WrkExt.MaxPoint.X, WrkExt.MinPoint.Y, WrkExt.MaxPoint.Z)
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.West(WrkPnt, TicLen)))
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.North(WrkPnt, TicLen)))
        RtnVal.Add(New Segment(WrkPnt, SupExtPoint3d.Down(WrkPnt, TicLen)))

        Return RtnVal
    End Function
    ''' <summary>
    ''' Z span; Thickness returns the same value.
    ''' </summary>
    <Extension()>
    Public Function Depth(ByVal WrkExt As Extents3d) As Double
        Return WrkExt.MaxPoint.Z - WrkExt.MinPoint.Z
    End Function
    ''' <summary>
    ''' Inclusive on every bound. With box (0,0,0)-(10,10,5) and point (10,3,8), X passes because 10
    ''' is not above 10, but Z 8 exceeds 5 and gives False; with IgnElv set the Z test is skipped
    ''' and the result is True.
    ''' </summary>
    <Extension()>
    Public Function Encloses(ByVal WrkExt As Extents3d, ByVal ChkPnt As Point3d, Optional IgnElv As Boolean = False) As Boolean
        Encloses = False
        If ChkPnt.X < WrkExt.MinPoint.X Then : Exit Function
        ElseIf ChkPnt.X > WrkExt.MaxPoint.X Then : Exit Function
        ElseIf ChkPnt.Y < WrkExt.MinPoint.Y Then : Exit Function
        ElseIf ChkPnt.Y > WrkExt.MaxPoint.Y Then : Exit Function
        End If
        If Not IgnElv Then
            If ChkPnt.Z < WrkExt.MinPoint.Z Then : Exit Function
            ElseIf ChkPnt.Z > WrkExt.MaxPoint.Z Then : Exit Function
            End If
        End If
        Encloses = True
    End Function
    <Extension()>
    Public Function Encloses(ByVal WrkExt As Extents3d, ByVal ChkExt As Extents3d, Optional IgnElv As Boolean = False) As Boolean
        Dim WrkPnts As List(Of Point3d) = ChkExt.Points3D
        Dim WrkLst As New List(Of Boolean)
        ' Every one of ChkExt's eight corners must lie within this box, in plan only when IgnElv
        ' is set; a single corner outside makes the result False.
        For Each IterPnt In ChkExt.Points3D
            WrkLst.Add(WrkExt.Encloses(IterPnt, IgnElv))
        Next
        Encloses = SupExtBoolean.AllTrue(WrkLst)
    End Function
    ''' <summary>
    ''' Pushes every face outward by ExpVal, subtracting it from the min and adding it to the max on
    ''' each axis, so a span of 10 with ExpVal 2 becomes 14.
    ''' </summary>
    <Extension()>
    Public Function ExpandBy(ByVal WrkExt As Extents3d, ByVal ExpVal As Double) As Extents3d
        Dim TmpMin As New Point3d(WrkExt.MinPoint.X - ExpVal, WrkExt.MinPoint.Y - ExpVal, WrkExt.MinPoint.Z - ExpVal)
        Dim TmpMax As New Point3d(WrkExt.MaxPoint.X + ExpVal, WrkExt.MaxPoint.Y + ExpVal, WrkExt.MaxPoint.Z + ExpVal)
        Return New Extents3d(TmpMin, TmpMax)
    End Function
    ''' <summary>
    ''' Keeps, in their original order, the points whose X and Y fall inside the box; passing True
    ''' ignores elevation, so a point far above or below the box still passes.
    ''' </summary>
    <Extension()>
    Public Function Filter(ByVal WrkExt As Extents3d, ByVal ChkPts As List(Of Point3d)) As List(Of Point3d)
        Filter = New List(Of Point3d)
        For Each IterPnt In ChkPts
            If WrkExt.Encloses(IterPnt, True) Then : Filter.Add(IterPnt)
            End If
        Next
    End Function
    <Extension()>
    Public Function Height(ByVal WrkExt As Extents3d) As Double
        Return WrkExt.MaxPoint.Y - WrkExt.MinPoint.Y
    End Function
    ''' <summary>
    ''' Returns False only when the extents equal a freshly constructed parameterless Extents3d, so
    ''' it detects extents never set rather than comparing min with max.
    ''' </summary>
    <Extension()>
    Public Function IsValid(ByVal WrkExt As Extents3d) As Boolean
        Dim TstExt As New Extents3d
        Return Not WrkExt.Equals(TstExt)
    End Function
    ''' <summary>
    ''' LowerLeft, LowerRight, UpperLeft and UpperRight all put Z at 0, giving plan corners;
    ''' Overlaps passes them to Encloses with elevation ignored, so that zero Z does not affect its
    ''' result.
    ''' </summary>
    <Extension()>
    Public Function LowerLeft(ByVal WrkExt As Extents3d) As Point3d
        Return New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, 0)
    End Function
    <Extension()>
    Public Function LowerRight(ByVal WrkExt As Extents3d) As Point3d
        Return New Point3d(WrkExt.MaxPoint.X, WrkExt.MinPoint.Y, 0)
    End Function
    ''' <summary>
    ''' Decides overlap in two stages, a separation test and then a count of contact evidence; only
    ''' X and Y coordinates are compared in the body.
    ''' </summary>
    <Extension()>
    Public Function Overlaps(ByVal PriExt As Extents3d, ByVal SecExt As Extents3d, Optional IgnElv As Boolean = True) As Boolean
        Dim NoOvrLap As Boolean
        Overlaps = True
        NoOvrLap = False
        ' If the second box lies wholly left of, right of, below or above the first, the boxes
        ' cannot overlap and the count is skipped.
        If SecExt.MaxPoint.X < PriExt.MinPoint.X Then : NoOvrLap = True
        ElseIf SecExt.MinPoint.X > PriExt.MaxPoint.X Then : NoOvrLap = True
        ElseIf SecExt.MaxPoint.Y < PriExt.MinPoint.Y Then : NoOvrLap = True
        ElseIf SecExt.MinPoint.Y > PriExt.MaxPoint.Y Then : NoOvrLap = True
        End If
        If NoOvrLap Then : Overlaps = False
        Else
            Dim CornCnt As Int16 = 0
            ' Counts corners of each box that fall inside the other, edges included.
            CornCnt += IIf(PriExt.Encloses(SecExt.LowerLeft, True), 1, 0)
            CornCnt += IIf(PriExt.Encloses(SecExt.UpperLeft, True), 1, 0)
            CornCnt += IIf(PriExt.Encloses(SecExt.UpperRight, True), 1, 0)
            CornCnt += IIf(PriExt.Encloses(SecExt.LowerRight, True), 1, 0)
            CornCnt += IIf(SecExt.Encloses(PriExt.LowerLeft, True), 1, 0)
            CornCnt += IIf(SecExt.Encloses(PriExt.UpperLeft, True), 1, 0)
            CornCnt += IIf(SecExt.Encloses(PriExt.UpperRight, True), 1, 0)
            CornCnt += IIf(SecExt.Encloses(PriExt.LowerRight, True), 1, 0)
            ' Cross case with no corner inside either box: Pri (0,0)-(10,2) and Sec (4,-5)-(6,5)
            ' give Sec's X range 4..6 inside 0..10 and Pri's Y range 0..2 inside -5..5, so this
            ' term adds 1. The next line tests the same shape with the roles swapped.
            CornCnt += IIf(SecExt.MinPoint.X >= PriExt.MinPoint.X AndAlso SecExt.MaxPoint.X <= PriExt.MaxPoint.X AndAlso PriExt.MinPoint.Y >= SecExt.MinPoint.Y AndAlso PriExt.MaxPoint.Y <= SecExt.MaxPoint.Y, 1, 0)
            CornCnt += IIf(PriExt.MinPoint.X >= SecExt.MinPoint.X AndAlso PriExt.MaxPoint.X <= SecExt.MaxPoint.X AndAlso SecExt.MinPoint.Y >= PriExt.MinPoint.Y AndAlso SecExt.MaxPoint.Y <= PriExt.MaxPoint.Y, 1, 0)
            ' Past the separation test, the result stays True only if at least one of the eight
            ' corners lies inside the other box, or the two boxes cross each other; touching edges
            ' count because enclosure is inclusive.
            If CornCnt = 0 Then : Overlaps = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Four plan corners at Z 0, in the same order as Corners on Extents2d.
    ''' </summary>
    <Extension()>
    Public Function Points2D(ByVal WrkExt As Extents3d) As List(Of Point3d)
        Points2D = New List(Of Point3d)
        '   Schema:  LL, UL, UR, LR
        Points2D.Add(New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, 0))
        Points2D.Add(New Point3d(WrkExt.MinPoint.X, WrkExt.MaxPoint.Y, 0))
        Points2D.Add(New Point3d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y, 0))
        Points2D.Add(New Point3d(WrkExt.MaxPoint.X, WrkExt.MinPoint.Y, 0))
    End Function
    ''' <summary>
    ''' All eight corners, bottom face then top face, each face in LL, UL, UR, LR order; the extents
    ''' form of Encloses relies on this list covering every corner.
    ''' </summary>
    <Extension()>
    Public Function Points3D(ByVal WrkExt As Extents3d) As List(Of Point3d)
        Points3D = New List(Of Point3d)
        '   Schema:  LL-Lo, UL-Lo, UR-Lo, LR-Lo, LL-Hi, UL-Hi, UR-Hi, LR-Hi
        Points3D.Add(New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, WrkExt.MinPoint.Z))
        Points3D.Add(New Point3d(WrkExt.MinPoint.X, WrkExt.MaxPoint.Y, WrkExt.MinPoint.Z))
        Points3D.Add(New Point3d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y, WrkExt.MinPoint.Z))
        Points3D.Add(New Point3d(WrkExt.MaxPoint.X, WrkExt.MinPoint.Y, WrkExt.MinPoint.Z))
        Points3D.Add(New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, WrkExt.MaxPoint.Z))
        Points3D.Add(New Point3d(WrkExt.MinPoint.X, WrkExt.MaxPoint.Y, WrkExt.MaxPoint.Z))
        Points3D.Add(New Point3d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y, WrkExt.MaxPoint.Z))
        Points3D.Add(New Point3d(WrkExt.MaxPoint.X, WrkExt.MinPoint.Y, WrkExt.MaxPoint.Z))
    End Function
    ''' <summary>
    ''' Distance along X from the min edge, or from the max edge when InvDir is set. With X from 2
    ''' to 12, a point at 5 gives 3, or 7 inverted; Math.Abs keeps points outside positive, so X 0
    ''' and X 4 both give 2.
    ''' </summary>
    <Extension()>
    Public Function RelativeX(ByVal WrkExt As Extents3d, ByVal PntLoc As Point3d, Optional InvDir As Boolean = False) As Double
        If InvDir Then : Return Math.Abs(WrkExt.MaxPoint.X - PntLoc.X)
        Else : Return Math.Abs(PntLoc.X - WrkExt.MinPoint.X)
        End If
    End Function
    <Extension()>
    Public Function RelativeY(ByVal WrkExt As Extents3d, ByVal PntLoc As Point3d, Optional InvDir As Boolean = False) As Double
        If InvDir Then : Return Math.Abs(WrkExt.MaxPoint.Y - PntLoc.Y)
        Else : Return Math.Abs(PntLoc.Y - WrkExt.MinPoint.Y)
        End If
    End Function
    ''' <summary>
    ''' Scales about the box's own center, so factor 2 on (0,0,0)-(10,10,10) gives
    ''' (-5,-5,-5)-(15,15,15); the caller receives the scaled box through the return value.
    ''' </summary>
    <Extension()>
    Public Function ScaledBy(ByVal WrkExt As Extents3d, ByVal SclFac As Double) As Extents3d
        WrkExt.TransformBy(Matrix3d.Scaling(SclFac, WrkExt.Center))
        Return WrkExt
    End Function
    ''' <summary>
    ''' Replaces only the max X and keeps the other bounds, writing into the caller's extents
    ''' through ByRef; the other five setters follow this pattern for their own coordinate.
    ''' </summary>
    <Extension()>
    Public Sub SetMaxX(ByRef WrkExt As Extents3d, ByVal SetVal As Double)
        WrkExt.Set(WrkExt.MinPoint, New Point3d(SetVal, WrkExt.MaxPoint.Y, WrkExt.MaxPoint.Z))
    End Sub
    <Extension()>
    Public Sub SetMaxY(ByRef WrkExt As Extents3d, ByVal SetVal As Double)
        WrkExt.Set(WrkExt.MinPoint, New Point3d(WrkExt.MaxPoint.X, SetVal, WrkExt.MaxPoint.Z))
    End Sub
    <Extension()>
    Public Sub SetMaxZ(ByRef WrkExt As Extents3d, ByVal SetVal As Double)
        WrkExt.Set(WrkExt.MinPoint, New Point3d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y, SetVal))
    End Sub
    <Extension()>
    Public Sub SetMinX(ByRef WrkExt As Extents3d, ByVal SetVal As Double)
        WrkExt.Set(New Point3d(SetVal, WrkExt.MinPoint.Y, WrkExt.MinPoint.Z), WrkExt.MaxPoint)
    End Sub
    <Extension()>
    Public Sub SetMinY(ByRef WrkExt As Extents3d, ByVal SetVal As Double)
        WrkExt.Set(New Point3d(WrkExt.MinPoint.X, SetVal, WrkExt.MinPoint.Z), WrkExt.MaxPoint)
    End Sub
    <Extension()>
    Public Sub SetMinZ(ByRef WrkExt As Extents3d, ByVal SetVal As Double)
        WrkExt.Set(New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, SetVal), WrkExt.MaxPoint)
    End Sub
    <Extension()>
    Public Function Thickness(ByVal WrkExt As Extents3d) As Double
        Return WrkExt.MaxPoint.Z - WrkExt.MinPoint.Z
    End Function
    ''' <summary>
    ''' Drops Z and keeps the plan min and max.
    ''' </summary>
    <Extension()>
    Public Function To2D(ByVal WrkExt As Extents3d) As Extents2d
        Return New Extents2d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y)
    End Function
    <Extension()>
    Public Function UpperLeft(ByVal WrkExt As Extents3d) As Point3d
        Return New Point3d(WrkExt.MinPoint.X, WrkExt.MaxPoint.Y, 0)
    End Function
    <Extension()>
    Public Function UpperRight(ByVal WrkExt As Extents3d) As Point3d
        Return New Point3d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y, 0)
    End Function
    <Extension()>
    Public Function Width(ByVal WrkExt As Extents3d) As Double
        Return WrkExt.MaxPoint.X - WrkExt.MinPoint.X
    End Function
End Module

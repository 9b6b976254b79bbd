' Helpers for 3D extents structures, mostly queries that measure a box, list its corners, test
' points and boxes against it, and derive new boxes from it. Methods that change a box in place
' (AddPoints, Initialize and the SetMin/SetMax subs) take it ByRef because Extents3d is a
' structure, while ExpandBy, ScaledBy and To2D return a new value. The point overload of Encloses
' and the corner helpers feed the box-level tests: the extents overload of Encloses checks eight
' corners, and Filter and Overlaps always test in plan, ignoring Z.
#Region "Namespaces"
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
#End Region

Public Module SupExtExtents3d

#Region "Subs"
    ''' <summary>
    ''' An empty list leaves WrkExt unchanged. Each point goes to Extents3d.AddPoint, which grows
    ''' the box to include it.
    ''' </summary>
    Public Sub AddPoints(ByRef WrkExt As Extents3d, ByVal PntLst As List(Of Point3d))

        For Each WrkPnt In PntLst
            WrkExt.AddPoint(WrkPnt)
        Next

    End Sub
#End Region

#Region "Functions"
    ''' <summary>
    ''' Width over height in plan, e.g. 20 by 10 gives 2. With zero height the Double division
    ''' yields infinity or NaN rather than throwing.
    ''' </summary>
    Public Function Aspect(ByVal WrkExt As Extents3d) As Double
        Return Width(WrkExt) / Height(WrkExt)
    End Function

    ''' <summary>
    ''' Plan area from the X and Y spans only; depth plays no part.
    ''' </summary>
    Public Function Area2D(ByVal WrkExt As Extents3d) As Double
        Return Width(WrkExt) * Height(WrkExt)
    End Function

    ''' <summary>
    ''' Midpoint on each axis, e.g. (0,0,0)-(10,4,2) gives (5,2,1).
    ''' </summary>
    Public Function Center(ByVal WrkExt As Extents3d) As Point3d

        Dim WrkY As Double = WrkExt.MinPoint.Y + (WrkExt.MaxPoint.Y - WrkExt.MinPoint.Y) * 0.5
        Dim WrkX As Double = WrkExt.MinPoint.X + (WrkExt.MaxPoint.X - WrkExt.MinPoint.X) * 0.5
        Dim WrkZ As Double = WrkExt.MinPoint.Z + (WrkExt.MaxPoint.Z - WrkExt.MinPoint.Z) * 0.5
        Return New Point3d(WrkX, WrkY, WrkZ)

    End Function

    ''' <summary>
    ''' Builds 24 segments of one length, three at each of the eight corners, which are every
    ''' min/max combination of X, Y and Z. At each corner the direction call for each axis depends
    ''' on which side the corner sits: East at min X and West at max X, North at min Y and South at
    ''' max Y, Up at min Z and Down at max Z. Every corner therefore gets one tic per axis.
    ''' </summary>
    Public Function CornerTics(ByVal WrkExt As Extents3d) As List(Of Segment)

        CornerTics = New List(Of Segment)

        ' The length comes from passing height, width and depth to SupGenDouble.Minimum, then
        ' passing that result with 0.1 to SupGenDouble.MultiplyBy.
        Dim TicLen As Double = SupGenDouble.MultiplyBy(SupGenDouble.Minimum(New List(Of Double) From {Height(WrkExt), Width(WrkExt), Depth(WrkExt)}), 0.1)

        Dim BLF As New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, WrkExt.MinPoint.Z)
        CornerTics.Add(New Segment(BLF, SupExtPoint3d.North(BLF, TicLen)))
        CornerTics.Add(New Segment(BLF, SupExtPoint3d.East(BLF, TicLen)))
        CornerTics.Add(New Segment(BLF, SupExtPoint3d.Up(BLF, TicLen)))

        Dim BLN As New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, WrkExt.MaxPoint.Z)
        CornerTics.Add(New Segment(BLN, SupExtPoint3d.North(BLN, TicLen)))
        CornerTics.Add(New Segment(BLN, SupExtPoint3d.East(BLN, TicLen)))
        CornerTics.Add(New Segment(BLN, SupExtPoint3d.Down(BLN, TicLen)))

        Dim TLN As New Point3d(WrkExt.MinPoint.X, WrkExt.MaxPoint.Y, WrkExt.MinPoint.Z)
        CornerTics.Add(New Segment(TLN, SupExtPoint3d.East(TLN, TicLen)))
        CornerTics.Add(New Segment(TLN, SupExtPoint3d.South(TLN, TicLen)))
        CornerTics.Add(New Segment(TLN, SupExtPoint3d.Up(TLN, TicLen)))

        Dim TLF As New Point3d(WrkExt.MinPoint.X, WrkExt.MaxPoint.Y, WrkExt.MaxPoint.Z)
        CornerTics.Add(New Segment(TLF, SupExtPoint3d.East(TLF, TicLen)))
        CornerTics.Add(New Segment(TLF, SupExtPoint3d.South(TLF, TicLen)))
        CornerTics.Add(New Segment(TLF, SupExtPoint3d.Down(TLF, TicLen)))

        Dim BRN As New Point3d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y, WrkExt.MinPoint.Z)
        CornerTics.Add(New Segment(BRN, SupExtPoint3d.West(BRN, TicLen)))
        CornerTics.Add(New Segment(BRN, SupExtPoint3d.South(BRN, TicLen)))
        CornerTics.Add(New Segment(BRN, SupExtPoint3d.Up(BRN, TicLen)))

        Dim BRF As New Point3d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y, WrkExt.MaxPoint.Z)
        CornerTics.Add(New Segment(BRF, SupExtPoint3d.West(BRF, TicLen)))
        CornerTics.Add(New Segment(BRF, SupExtPoint3d.South(BRF, TicLen)))
        CornerTics.Add(New Segment(BRF, SupExtPoint3d.Down(BRF, TicLen)))

        Dim TRN As New Point3d(WrkExt.MaxPoint.X, WrkExt.MinPoint.Y, WrkExt.MinPoint.Z)
        CornerTics.Add(New Segment(TRN, SupExtPoint3d.West(TRN, TicLen)))
        CornerTics.Add(New Segment(TRN, SupExtPoint3d.North(TRN, TicLen)))
        CornerTics.Add(New Segment(TRN, SupExtPoint3d.Up(TRN, TicLen)))

        Dim TRF As New Point3d(WrkExt.MaxPoint.X, WrkExt.MinPoint.Y, WrkExt.MaxPoint.Z)
        CornerTics.Add(New Segment(TRF, SupExtPoint3d.West(TRF, TicLen)))
        CornerTics.Add(New Segment(TRF, SupExtPoint3d.North(TRF, TicLen)))
        CornerTics.Add(New Segment(TRF, SupExtPoint3d.Down(TRF, TicLen)))

        Return CornerTics

    End Function

    ''' <summary>
    ''' Z span; Thickness returns the same value.
    ''' </summary>
    Public Function Depth(ByVal WrkExt As Extents3d) As Double
        Return WrkExt.MaxPoint.Z - WrkExt.MinPoint.Z
    End Function

    ''' <summary>
    ''' All bounds are inclusive. With IgnElv set, only X and Y are tested, so a point at any Z
    ''' inside the plan box counts as enclosed.
    ''' </summary>
    Public Function Encloses(ByVal WrkExt As Extents3d, ByVal ChkPnt As Point3d, Optional ByVal IgnElv As Boolean = False) As Boolean
        Encloses = False
        If ChkPnt.X >= WrkExt.MinPoint.X Then
            If ChkPnt.X <= WrkExt.MaxPoint.X Then
                If ChkPnt.Y >= WrkExt.MinPoint.Y Then
                    If ChkPnt.Y <= WrkExt.MaxPoint.Y Then
                        If Not IgnElv Then
                            If ChkPnt.Z >= WrkExt.MinPoint.Z Then
                                If ChkPnt.Z <= WrkExt.MaxPoint.Z Then
                                    Encloses = True
                                End If
                            End If
                        Else
                            Encloses = True
                        End If
                    End If
                End If
            End If
        End If
        Return Encloses
    End Function

    ''' <summary>
    ''' True only when SupExtBoolean.AllTrue accepts the results for all eight corners of ChkExt,
    ''' each tested with the point overload and the same IgnElv. For axis-aligned boxes, all eight
    ''' corners lying inside WrkExt is the same as the whole of ChkExt lying inside it.
    ''' </summary>
    Public Function Encloses(ByVal WrkExt As Extents3d, ByVal ChkExt As Extents3d, Optional ByVal IgnElv As Boolean = False) As Boolean
        Dim WrkPnts As List(Of Point3d) = Points3D(ChkExt)
        Dim EncLst As New List(Of Boolean)
        For Each WrkPnt In Points3D(ChkExt)
            EncLst.Add(Encloses(WrkExt, WrkPnt, IgnElv))
        Next
        Return SupExtBoolean.AllTrue(EncLst)
    End Function

    ''' <summary>
    ''' Pushes every face outward by ExpVal on all three axes, e.g. (0,0,0)-(10,10,10) with 2 gives
    ''' (-2,-2,-2)-(12,12,12).
    ''' </summary>
    Public Function ExpandBy(ByVal WrkExt As Extents3d, ByVal ExpVal As Double) As Extents3d
        Dim NewMin As New Point3d(WrkExt.MinPoint.X - ExpVal, WrkExt.MinPoint.Y - ExpVal, WrkExt.MinPoint.Z - ExpVal)
        Dim NewMax As New Point3d(WrkExt.MaxPoint.X + ExpVal, WrkExt.MaxPoint.Y + ExpVal, WrkExt.MaxPoint.Z + ExpVal)
        Return New Extents3d(NewMin, NewMax)
    End Function

    Public Function Filter(ByVal WrkExt As Extents3d, ByVal ChkPts As List(Of Point3d)) As List(Of Point3d)
        'Filters points to only those inside of extents
        Filter = New List(Of Point3d)
        For Each WrkPnt In ChkPts
            ' Passes True for IgnElv, so the test is in plan and a point's Z never excludes it.
            If Encloses(WrkExt, WrkPnt, True) Then Filter.Add(WrkPnt)
        Next
        Return Filter
    End Function

    Public Function Overlaps(ByVal PriExt As Extents3d, ByVal SecExt As Extents3d, Optional ByVal IgnElv As Boolean = True) As Boolean

        'overlap, return true

        Overlaps = True

        'no overlap, if any condition is met then overlap false

        Dim NotOvr As Boolean = False
        ' The first pass rejects boxes that lie wholly to one side in X or Y. The tests are
        ' strict, so boxes that only touch along an edge get past this step.
        If SecExt.MaxPoint.X < PriExt.MinPoint.X Then
            NotOvr = True
        ElseIf SecExt.MinPoint.X > PriExt.MaxPoint.X Then
            NotOvr = True
        ElseIf SecExt.MaxPoint.Y < PriExt.MinPoint.Y Then
            NotOvr = True
        ElseIf SecExt.MinPoint.Y > PriExt.MaxPoint.Y Then
            NotOvr = True
        End If
        ' Z plays no part in the corner step either: the corner helpers set Z to 0 and Encloses is
        ' told to ignore it. Example: (0,0)-(10,10) and (10,0)-(20,10) share an edge and pass the
        ' first step, and the second box's lower-left (10,0) is enclosed inclusively, so the
        ' result is True.
        If NotOvr Then
            Overlaps = False
        Else
            'must have at least one corner in the other
            If 0 + IIf(Encloses(PriExt, LowerLeft(SecExt), True), 1, 0) +
                   IIf(Encloses(PriExt, UpperLeft(SecExt), True), 1, 0) +
                   IIf(Encloses(PriExt, UpperRight(SecExt), True), 1, 0) +
                   IIf(Encloses(PriExt, LowerRight(SecExt), True), 1, 0) +
                   IIf(Encloses(SecExt, LowerLeft(PriExt), True), 1, 0) +
                   IIf(Encloses(SecExt, UpperLeft(PriExt), True), 1, 0) +
                   IIf(Encloses(SecExt, UpperRight(PriExt), True), 1, 0) +
                   IIf(Encloses(SecExt, LowerRight(PriExt), True), 1, 0) = 0 Then Overlaps = False

        End If

        Return Overlaps

    End Function

    Public Function Height(ByVal WrkExt As Extents3d) As Double
        Return WrkExt.MaxPoint.Y - WrkExt.MinPoint.Y
    End Function

    ''' <summary>
    ''' Sets min to Double.MinValue and max to Double.MaxValue on every axis, so the point overload
    ''' of Encloses accepts any finite point. AddPoints cannot change the result, since adding
    ''' points only grows a box.
    ''' </summary>
    Public Sub Initialize(ByRef WrkExt As Extents3d)
        Dim MinPnt As New Point3d(Double.MinValue, Double.MinValue, Double.MinValue)
        Dim MaxPnt As New Point3d(Double.MaxValue, Double.MaxValue, Double.MaxValue)
        WrkExt = New Extents3d(MinPnt, MaxPnt)
    End Sub

    ''' <summary>
    ''' Returns False only when WrkExt equals a parameterless Extents3d.
    ''' </summary>
    Public Function IsValid(ByVal WrkExt As Extents3d) As Boolean
        Return Not (WrkExt.Equals(New Extents3d))
    End Function

    ''' <summary>
    ''' Plan corner with Z forced to 0, whatever the box's elevation; LowerRight, UpperLeft and
    ''' UpperRight do the same.
    ''' </summary>
    Public Function LowerLeft(ByVal WrkExt As Extents3d) As Point3d
        Return New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, 0)
    End Function

    Public Function LowerRight(ByVal WrkExt As Extents3d) As Point3d
        Return New Point3d(WrkExt.MaxPoint.X, WrkExt.MinPoint.Y, 0)
    End Function

    ''' <summary>
    ''' Same clockwise order from lower-left as the 2D Corners helper, with every Z set to 0.
    ''' </summary>
    Public Function Points2D(ByVal WrkExt As Extents3d) As List(Of Point3d)
        Dim OutLst As New List(Of Point3d)
        OutLst.Add(New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, 0))
        OutLst.Add(New Point3d(WrkExt.MinPoint.X, WrkExt.MaxPoint.Y, 0))
        OutLst.Add(New Point3d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y, 0))
        OutLst.Add(New Point3d(WrkExt.MaxPoint.X, WrkExt.MinPoint.Y, 0))
        Return OutLst
    End Function

    ''' <summary>
    ''' Four corners at min Z, then the same four at max Z, each ring in the order of Points2D.
    ''' </summary>
    Public Function Points3D(ByVal WrkExt As Extents3d) As List(Of Point3d)
        Dim Pts As New List(Of Point3d)
        Pts.Add(New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, WrkExt.MinPoint.Z))
        Pts.Add(New Point3d(WrkExt.MinPoint.X, WrkExt.MaxPoint.Y, WrkExt.MinPoint.Z))
        Pts.Add(New Point3d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y, WrkExt.MinPoint.Z))
        Pts.Add(New Point3d(WrkExt.MaxPoint.X, WrkExt.MinPoint.Y, WrkExt.MinPoint.Z))
        Pts.Add(New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, WrkExt.MaxPoint.Z))
        Pts.Add(New Point3d(WrkExt.MinPoint.X, WrkExt.MaxPoint.Y, WrkExt.MaxPoint.Z))
        Pts.Add(New Point3d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y, WrkExt.MaxPoint.Z))
        Pts.Add(New Point3d(WrkExt.MaxPoint.X, WrkExt.MinPoint.Y, WrkExt.MaxPoint.Z))
        Return Pts
    End Function

    ''' <summary>
    ''' Distance from the min X face, or from the max X face when InvDir is set. Math.Abs drops the
    ''' sign, so outside points also give positive values: with X from 2 to 12, point X 5 gives 3 (7
    ''' inverted), and X 0 gives 2, the same as X 4.
    ''' </summary>
    Public Function RelativeX(ByVal WrkExt As Extents3d, ByVal PntLoc As Point3d, Optional ByVal InvDir As Boolean = False) As Double
        If InvDir Then
            Return Math.Abs(WrkExt.MaxPoint.X - PntLoc.X)
        Else
            Return Math.Abs(PntLoc.X - WrkExt.MinPoint.X)
        End If
    End Function

    ''' <summary>
    ''' Same as RelativeX, on the Y axis.
    ''' </summary>
    Public Function RelativeY(ByVal WrkExt As Extents3d, ByVal PntLoc As Point3d, Optional ByVal InvDir As Boolean = False) As Double
        If InvDir Then
            Return Math.Abs(WrkExt.MaxPoint.Y - PntLoc.Y)
        Else
            Return Math.Abs(PntLoc.Y - WrkExt.MinPoint.Y)
        End If
    End Function

    ''' <summary>
    ''' WrkExt is a ByVal copy, so TransformBy changes only the returned value. Scaling is about the
    ''' center, e.g. (0,0,0)-(10,10,10) by 2 gives (-5,-5,-5)-(15,15,15).
    ''' </summary>
    Public Function ScaledBy(ByVal WrkExt As Extents3d, ByVal SclFac As Double) As Extents3d
        WrkExt.TransformBy(Matrix3d.Scaling(SclFac, Center(WrkExt)))
        Return WrkExt
    End Function

    ''' <summary>
    ''' Each setter replaces one coordinate through Extents3d.Set and keeps the other five; ByRef
    ''' carries the change back to the caller.
    ''' </summary>
    Public Sub SetMaxX(ByRef WrkExt As Extents3d, ByVal SetVal As Double)
        WrkExt.Set(WrkExt.MinPoint, New Point3d(SetVal, WrkExt.MaxPoint.Y, WrkExt.MaxPoint.Z))
    End Sub

    Public Sub SetMaxY(ByRef WrkExt As Extents3d, ByVal SetVal As Double)
        WrkExt.Set(WrkExt.MinPoint, New Point3d(WrkExt.MaxPoint.X, SetVal, WrkExt.MaxPoint.Z))
    End Sub

    Public Sub SetMaxZ(ByRef WrkExt As Extents3d, ByVal SetVal As Double)
        WrkExt.Set(WrkExt.MinPoint, New Point3d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y, SetVal))
    End Sub

    Public Sub SetMinX(ByRef WrkExt As Extents3d, ByVal SetVal As Double)
        WrkExt.Set(New Point3d(SetVal, WrkExt.MinPoint.Y, WrkExt.MinPoint.Z), WrkExt.MaxPoint)
    End Sub

    Public Sub SetMinY(ByRef WrkExt As Extents3d, ByVal SetVal As Double)
        WrkExt.Set(New Point3d(WrkExt.MinPoint.X, SetVal, WrkExt.MinPoint.Z), WrkExt.MaxPoint)
    End Sub

    Public Sub SetMinZ(ByRef WrkExt As Extents3d, ByVal SetVal As Double)
        WrkExt.Set(New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, SetVal), WrkExt.MaxPoint)
    End Sub

    Public Function Thickness(ByVal WrkExt As Extents3d) As Double
        Return WrkExt.MaxPoint.Z - WrkExt.MinPoint.Z
    End Function

    ''' <summary>
    ''' Drops Z and keeps the X and Y bounds.
    ''' </summary>
    Public Function To2D(ByVal WrkExt As Extents3d) As Extents2d
        Return New Extents2d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y)
    End Function

    Public Function UpperLeft(ByVal WrkExt As Extents3d) As Point3d
        Return New Point3d(WrkExt.MinPoint.X, WrkExt.MaxPoint.Y, 0)
    End Function

    Public Function UpperRight(ByVal WrkExt As Extents3d) As Point3d
        Return New Point3d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y, 0)
    End Function

    Public Function Width(ByVal WrkExt As Extents3d) As Double
        Return WrkExt.MaxPoint.X - WrkExt.MinPoint.X
    End Function
#End Region

End Module

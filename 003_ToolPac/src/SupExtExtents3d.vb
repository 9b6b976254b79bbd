' Helpers for AutoCAD Extents3d boxes that measure spans, centers and corners, test points and
' boxes for containment or overlap, build corner tick segments, and resize or adjust the box.
' Width, Height and Depth feed Aspect, Area2D and CornerTics, Points3D feeds the box-in-box
' Encloses, and the flat corner helpers feed Overlaps. The point Encloses is the shared test under
' Filter, the box Encloses and Overlaps. AddPoints and the SetMin and SetMax subs change the
' caller's box through ByRef, while ExpandBy and ScaledBy return their result.
Imports Autodesk.AutoCAD.Geometry, Autodesk.AutoCAD.DatabaseServices

Public Module SupExtExtents3d
    ''' <summary>
    ''' Each point goes to Extents3d.AddPoint, which widens the box to take it in, and the box comes
    ''' back through ByRef; an empty list leaves it as it was.
    ''' </summary>
    Public Sub AddPoints(ByRef WrkExt As Extents3d, ByVal PntLst As List(Of Point3d))
        For Each PntItm As Point3d In PntLst
            WrkExt.AddPoint(PntItm)
        Next
    End Sub
    ''' <summary>
    ''' Width over height in the XY plane, so 20 by 10 gives 2; Z plays no part, and a zero height
    ''' gives a Double division result rather than an exception.
    ''' </summary>
    Public Function Aspect(ByVal WrkExt As Extents3d) As Double
        Return Width(WrkExt) / Height(WrkExt)
    End Function
    ''' <summary>
    ''' Footprint area in XY only; depth is not used, so a 20 by 10 by 5 box gives 200.
    ''' </summary>
    Public Function Area2D(ByVal WrkExt As Extents3d) As Double
        Return Width(WrkExt) * Height(WrkExt)
    End Function
    ''' <summary>
    ''' Each coordinate is the minimum plus half the span on that axis, so a box from (0,0,0) to
    ''' (10,4,2) centers at (5,2,1).
    ''' </summary>
    Public Function Center(ByVal WrkExt As Extents3d) As Point3d
        Dim PntLoc As Double, PntMin As Double, PntMax As Double, PntVal As Point3d
        Dim PosX As Double, PosY As Double, PosZ As Double
        PntMin = WrkExt.MinPoint.Y : PntMax = WrkExt.MaxPoint.Y
        PosY = PntMin + (PntMax - WrkExt.MinPoint.Y) / 2
        PntMin = WrkExt.MinPoint.X
        PosX = PntMin + (WrkExt.MaxPoint.X - WrkExt.MinPoint.X) / 2
        PntMin = WrkExt.MinPoint.Z
        PosZ = PntMin + (WrkExt.MaxPoint.Z - WrkExt.MinPoint.Z) / 2
        PntVal = New Point3d(PosX, PosY, PosZ)
        Return PntVal
    End Function
    ''' <summary>
    ''' Builds 24 short segments, three at each of the eight box corners, each drawn with a
    ''' SupExtPoint3d direction helper picked by the faces meeting there, for example North, East
    ''' and Up at the minimum corner and West, South and Down at the maximum corner.
    ''' </summary>
    Public Function CornerTics(ByVal WrkExt As Extents3d) As List(Of Segment)
        Dim WrkDbl As Double, DblLst As List(Of Double)
        Dim TicLen As Double, TicLst As New List(Of Segment)
        Dim Bot1 As Point3d, Bot2 As Point3d, Top1 As Point3d, Top2 As Point3d
        DblLst = New List(Of Double)
        ' The three spans are gathered so SupGenDouble can size every tick from them with the
        ' factor 0.1; a box with a zero span puts a zero into this list.
        DblLst.Add(Height(WrkExt))
        DblLst.Add(Width(WrkExt))
        DblLst.Add(Depth(WrkExt))
        TicLen = SupGenDouble.MultiplyBy(SupGenDouble.Minimum(DblLst), 0.1)
        Bot1 = New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, WrkExt.MinPoint.Z)
        TicLst.Add(New Segment(Bot1, SupExtPoint3d.North(Bot1, TicLen)))
        TicLst.Add(New Segment(Bot1, SupExtPoint3d.East(Bot1, TicLen)))
        TicLst.Add(New Segment(Bot1, SupExtPoint3d.Up(Bot1, TicLen)))
        Bot2 = New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, WrkExt.MaxPoint.Z)
        TicLst.Add(New Segment(Bot2, SupExtPoint3d.North(Bot2, TicLen)))
        TicLst.Add(New Segment(Bot2, SupExtPoint3d.East(Bot2, TicLen)))
        TicLst.Add(New Segment(Bot2, SupExtPoint3d.Down(Bot2, TicLen)))
        ' The remaining corners reuse the four point variables, first the two at minimum X and
        ' maximum Y, then the four at maximum X, each taking its Z from MinPoint.Z or MaxPoint.Z.
        WrkDbl = WrkExt.MaxPoint.Y
        Top1 = New Point3d(WrkExt.MinPoint.X, WrkDbl, WrkExt.MinPoint.Z)
        TicLst.Add(New Segment(Top1, SupExtPoint3d.East(Top1, TicLen)))
        TicLst.Add(New Segment(Top1, SupExtPoint3d.South(Top1, TicLen)))
        TicLst.Add(New Segment(Top1, SupExtPoint3d.Up(Top1, TicLen)))
        Top2 = New Point3d(WrkExt.MinPoint.X, WrkDbl, WrkExt.MaxPoint.Z)
        TicLst.Add(New Segment(Top2, SupExtPoint3d.East(Top2, TicLen)))
        TicLst.Add(New Segment(Top2, SupExtPoint3d.South(Top2, TicLen)))
        TicLst.Add(New Segment(Top2, SupExtPoint3d.Down(Top2, TicLen)))
        WrkDbl = WrkExt.MaxPoint.X
        Bot1 = New Point3d(WrkDbl, WrkExt.MaxPoint.Y, WrkExt.MinPoint.Z)
        TicLst.Add(New Segment(Bot1, SupExtPoint3d.West(Bot1, TicLen)))
        TicLst.Add(New Segment(Bot1, SupExtPoint3d.South(Bot1, TicLen)))
        TicLst.Add(New Segment(Bot1, SupExtPoint3d.Up(Bot1, TicLen)))
        Bot2 = New Point3d(WrkDbl, WrkExt.MaxPoint.Y, WrkExt.MaxPoint.Z)
        TicLst.Add(New Segment(Bot2, SupExtPoint3d.West(Bot2, TicLen)))
        TicLst.Add(New Segment(Bot2, SupExtPoint3d.South(Bot2, TicLen)))
        TicLst.Add(New Segment(Bot2, SupExtPoint3d.Down(Bot2, TicLen)))
        Top1 = New Point3d(WrkDbl, WrkExt.MinPoint.Y, WrkExt.MinPoint.Z)
        TicLst.Add(New Segment(Top1, SupExtPoint3d.West(Top1, TicLen)))
        TicLst.Add(New Segment(Top1, SupExtPoint3d.North(Top1, TicLen)))
        TicLst.Add(New Segment(Top1, SupExtPoint3d.Up(Top1, TicLen)))
        Top2 = New Point3d(WrkDbl, WrkExt.MinPoint.Y, WrkExt.MaxPoint.Z)
        TicLst.Add(New Segment(Top2, SupExtPoint3d.West(Top2, TicLen)))
        TicLst.Add(New Segment(Top2, SupExtPoint3d.North(Top2, TicLen)))
        TicLst.Add(New Segment(Top2, SupExtPoint3d.Down(Top2, TicLen)))
        Return TicLst
    End Function
    Public Function Depth(ByVal WrkExt As Extents3d) As Double
        Return WrkExt.MaxPoint.Z - WrkExt.MinPoint.Z
    End Function
    ''' <summary>
    ''' All bounds are inclusive; with IgnElv set only X and Y are checked, so a point at any
    ''' elevation over the footprint counts as enclosed.
    ''' </summary>
    Public Function Encloses(ByVal WrkExt As Extents3d, ByVal ChkPnt As Point3d, Optional ByVal IgnElv As Boolean = False) As Boolean
        Dim IsEncld As Boolean = False
        If ChkPnt.X >= WrkExt.MinPoint.X Then
            If ChkPnt.X <= WrkExt.MaxPoint.X Then
                If ChkPnt.Y >= WrkExt.MinPoint.Y Then
                    If ChkPnt.Y <= WrkExt.MaxPoint.Y Then
                        If Not IgnElv Then
                            If ChkPnt.Z >= WrkExt.MinPoint.Z Then
                                If ChkPnt.Z <= WrkExt.MaxPoint.Z Then
                                    IsEncld = True
                                End If
                            End If
                        Else
                            IsEncld = True
                        End If
                    End If
                End If
            End If
        End If
        Return IsEncld
    End Function
    ''' <summary>
    ''' A box is convex, so when all eight corners of ChkExt from Points3D pass the point test, the
    ''' whole of ChkExt lies inside WrkExt; SupExtBoolean.AllTrue combines the eight results.
    ''' </summary>
    Public Function Encloses(ByVal WrkExt As Extents3d, ByVal ChkExt As Extents3d, Optional ByVal IgnElv As Boolean = False) As Boolean
        Dim PntLst As List(Of Point3d) = Points3D(ChkExt)
        Dim EncList As New List(Of Boolean)
        For Each TmpPnt As Point3d In Points3D(ChkExt)
            EncList.Add(Encloses(WrkExt, TmpPnt, IgnElv))
        Next
        Return SupExtBoolean.AllTrue(EncList)
    End Function
    ''' <summary>
    ''' Moves every face outward by ExpVal, so each span grows by twice ExpVal: X from 0 to 10
    ''' expanded by 1 becomes -1 to 11. A negative value moves the faces inward.
    ''' </summary>
    Public Function ExpandBy(ByVal WrkExt As Extents3d, ByVal ExpVal As Double) As Extents3d
        Dim MinPnt As Point3d = New Point3d(WrkExt.MinPoint.X - ExpVal, WrkExt.MinPoint.Y - ExpVal, WrkExt.MinPoint.Z - ExpVal)
        Dim MaxPnt As Point3d = New Point3d(WrkExt.MaxPoint.X + ExpVal, WrkExt.MaxPoint.Y + ExpVal, WrkExt.MaxPoint.Z + ExpVal)
        Return New Extents3d(MinPnt, MaxPnt)
    End Function
    ''' <summary>
    ''' Keeps the points whose X and Y fall inside the box, edges included, in their input order;
    ''' elevation is ignored.
    ''' </summary>
    Public Function Filter(ByVal WrkExt As Extents3d, ByVal ChkPts As List(Of Point3d)) As List(Of Point3d)
        Dim FlrLst As New List(Of Point3d)
        For Each PntItm As Point3d In ChkPts
            If Encloses(WrkExt, PntItm, True) Then FlrLst.Add(PntItm)
        Next
        Return FlrLst
    End Function
    Public Function Height(ByVal WrkExt As Extents3d) As Double
        Return WrkExt.MaxPoint.Y - WrkExt.MinPoint.Y
    End Function
    ''' <summary>
    ''' Compares against a newly constructed Extents3d and returns False only when WrkExt equals
    ''' that default value.
    ''' </summary>
    Public Function IsValid(ByVal WrkExt As Extents3d) As Boolean
        Dim NewExt As New Extents3d
        Return Not WrkExt.Equals(NewExt)
    End Function
    ''' <summary>
    ''' The flat corner helpers return XY corners with Z fixed at 0, which Overlaps then tests with
    ''' elevation ignored.
    ''' </summary>
    Public Function LowerLeft(ByVal WrkExt As Extents3d) As Point3d
        Return New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, 0)
    End Function
    Public Function LowerRight(ByVal WrkExt As Extents3d) As Point3d
        Return New Point3d(WrkExt.MaxPoint.X, WrkExt.MinPoint.Y, 0)
    End Function
    ''' <summary>
    ''' Boxes apart in X or Y are rejected first. Otherwise there is overlap when any XY corner of
    ''' either box lies inside the other, edges included, or when the boxes cross. The corners are flat and tested with
    ''' elevation ignored, so Z never decides the result.
    ''' </summary>
    Public Function Overlaps(ByVal PriExt As Extents3d, ByVal SecExt As Extents3d, Optional ByVal IgnElv As Boolean = True) As Boolean
        ' NotInt is set when Sec lies wholly left of, right of, below or above Pri; the
        ' comparisons are strict, so boxes whose edges touch are not treated as apart.
        Dim DblChk As Short = 0, IsOvr As Boolean = True, NotInt As Boolean = False
        If SecExt.MaxPoint.X < PriExt.MinPoint.X Then NotInt = True
        If SecExt.MinPoint.X > PriExt.MaxPoint.X Then NotInt = True
        If SecExt.MaxPoint.Y < PriExt.MinPoint.Y Then NotInt = True
        If SecExt.MinPoint.Y > PriExt.MaxPoint.Y Then NotInt = True
        If NotInt Then
            IsOvr = False
        Else
            ' DblChk counts how many of the eight flat corners fall inside the other box, and any
            ' nonzero count leaves IsOvr True.
            DblChk += IIf(Encloses(PriExt, LowerLeft(SecExt), True), 1, 0)
            DblChk += IIf(Encloses(PriExt, UpperLeft(SecExt), True), 1, 0)
            DblChk += IIf(Encloses(PriExt, UpperRight(SecExt), True), 1, 0)
            DblChk += IIf(Encloses(PriExt, LowerRight(SecExt), True), 1, 0)
            DblChk += IIf(Encloses(SecExt, LowerLeft(PriExt), True), 1, 0)
            DblChk += IIf(Encloses(SecExt, UpperLeft(PriExt), True), 1, 0)
            DblChk += IIf(Encloses(SecExt, UpperRight(PriExt), True), 1, 0)
            DblChk += IIf(Encloses(SecExt, LowerRight(PriExt), True), 1, 0)
            ' With no corner inside either box, overlap remains only for a crossing, where one box
            ' spans the other's Y while sitting within its X. Example: Pri with X 0 to 10 and Y 4
            ' to 6 against Sec with X 4 to 6 and Y 0 to 10 puts no corner inside the other box,
            ' yet the first clause holds, so IsOvr stays True.
            If DblChk = 0 AndAlso Not ((SecExt.MinPoint.X >= PriExt.MinPoint.X AndAlso SecExt.MaxPoint.X <= PriExt.MaxPoint.X AndAlso PriExt.MinPoint.Y >= SecExt.MinPoint.Y AndAlso PriExt.MaxPoint.Y <= SecExt.MaxPoint.Y) OrElse (PriExt.MinPoint.X >= SecExt.MinPoint.X AndAlso PriExt.MaxPoint.X <= SecExt.MaxPoint.X AndAlso SecExt.MinPoint.Y >= PriExt.MinPoint.Y AndAlso SecExt.MaxPoint.Y <= PriExt.MaxPoint.Y)) Then IsOvr = False
        End If
        Return IsOvr
    End Function
    ''' <summary>
    ''' The four XY corners, in the same clockwise order as the first four from Points3D, with Z
    ''' flattened to 0.
    ''' </summary>
    Public Function Points2D(ByVal WrkExt As Extents3d) As List(Of Point3d)
        Dim LstPts As New List(Of Point3d)
        LstPts.Add(New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, 0))
        LstPts.Add(New Point3d(WrkExt.MinPoint.X, WrkExt.MaxPoint.Y, 0))
        LstPts.Add(New Point3d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y, 0))
        LstPts.Add(New Point3d(WrkExt.MaxPoint.X, WrkExt.MinPoint.Y, 0))
        Return LstPts
    End Function
    ''' <summary>
    ''' The bottom ring at MinPoint.Z comes first, then the top ring at MaxPoint.Z, each running
    ''' clockwise from the lower-left.
    ''' </summary>
    Public Function Points3D(ByVal WrkExt As Extents3d) As List(Of Point3d)
        Dim LstPts As New List(Of Point3d)
        LstPts.Add(New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, WrkExt.MinPoint.Z))
        LstPts.Add(New Point3d(WrkExt.MinPoint.X, WrkExt.MaxPoint.Y, WrkExt.MinPoint.Z))
        LstPts.Add(New Point3d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y, WrkExt.MinPoint.Z))
        LstPts.Add(New Point3d(WrkExt.MaxPoint.X, WrkExt.MinPoint.Y, WrkExt.MinPoint.Z))
        LstPts.Add(New Point3d(WrkExt.MinPoint.X, WrkExt.MinPoint.Y, WrkExt.MaxPoint.Z))
        LstPts.Add(New Point3d(WrkExt.MinPoint.X, WrkExt.MaxPoint.Y, WrkExt.MaxPoint.Z))
        LstPts.Add(New Point3d(WrkExt.MaxPoint.X, WrkExt.MaxPoint.Y, WrkExt.MaxPoint.Z))
        LstPts.Add(New Point3d(WrkExt.MaxPoint.X, WrkExt.MinPoint.Y, WrkExt.MaxPoint.Z))
        Return LstPts
    End Function
    ''' <summary>
    ''' Distance along X from the minimum edge, or from the maximum edge when InvDir is set;
    ''' Math.Abs makes a point outside the box give a positive distance too. For X from 2 to 10 and
    ''' a point at 5, this gives 3, or 5 when inverted.
    ''' </summary>
    Public Function RelativeX(ByVal WrkExt As Extents3d, ByVal PntLoc As Point3d, Optional ByVal InvDir As Boolean = False) As Double
        If InvDir Then
            Return Math.Abs(WrkExt.MaxPoint.X - PntLoc.X)
        Else
            Return Math.Abs(PntLoc.X - WrkExt.MinPoint.X)
        End If
    End Function
    Public Function RelativeY(ByVal WrkExt As Extents3d, ByVal PntLoc As Point3d, Optional ByVal InvDir As Boolean = False) As Double
        If InvDir Then
            Return Math.Abs(WrkExt.MaxPoint.Y - PntLoc.Y)
        Else
            Return Math.Abs(PntLoc.Y - WrkExt.MinPoint.Y)
        End If
    End Function
    ''' <summary>
    ''' Scales about the box's own center, so the center stays fixed: X from 0 to 10 scaled by 2
    ''' gives -5 to 15.
    ''' </summary>
    Public Function ScaledBy(ByVal WrkExt As Extents3d, ByVal SclFac As Double) As Extents3d
        WrkExt.TransformBy(Matrix3d.Scaling(SclFac, Center(WrkExt)))
        Return WrkExt
    End Function
    ''' <summary>
    ''' Each setter rebuilds the box through Extents3d.Set, replacing one coordinate and keeping the
    ''' other five, and writes the box back through ByRef.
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
    ''' Drops Z and keeps the XY rectangle from MinPoint to MaxPoint.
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
End Module

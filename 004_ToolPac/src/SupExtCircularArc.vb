' Extension functions that derive curve quantities from AutoCAD CircularArc2d and CircularArc3d
' values: lengths, chords, azimuths, offsets, areas, bulge, slope, sample points and an Arc
' entity. Most formulas take EndAngle as the swept angle and multiply it by Radius, so they assume
' StartAngle is zero, and mid-arc points are evaluated at half of EndAngle. ArcLength2D builds on
' ArcMidPoint, Points and Slope build on the length functions, and azimuths, sides and point moves
' come from SupGenMath and SupExtPoint3d. SetWeighted rebuilds an arc from a point list by
' averaging candidate arcs.
Imports Autodesk.AutoCAD.Geometry

Public Module SupExtCircularArc

  <Runtime.CompilerServices.Extension()> Public Function ArcLength(ByVal CirArc As CircularArc2d) As Double
    ' Radius 10 with EndAngle π/2 gives 15.708.
    ArcLength = CirArc.EndAngle * CirArc.Radius
  End Function

  <Runtime.CompilerServices.Extension()> Public Function Clockwise(ByVal CirArc As CircularArc2d) As Boolean
    ' The arc is lifted to 3D so the start, end and center triple can go to the point-list
    ' Clockwise test.
    Clockwise = SupExtPoint3d.Clockwise(New List(Of Point3d)({CirArc.StartPoint.To3D, CirArc.EndPoint.To3D, CirArc.Center.To3D}))
  End Function

  <Runtime.CompilerServices.Extension()> Public Function ArcCotangent(ByVal CirArc As CircularArc3d) As Double
    Dim E As Double = Math.Tan(CirArc.EndAngle * 0.25)
    ' With E = tan(Δ/4), (1/E − E)/2 equals cot(Δ/2); for Δ = π/2, E = 0.4142 and the result is
    ' 1.0.
    ArcCotangent = ((1 / E) - E) * 0.5
  End Function


  ''' <summary> Returns the length of the circular arc component in the X-Y plane which can be less than the 3d length 06-01-21 </summary>
  <Runtime.CompilerServices.Extension()> Public Function ArcLength2D(ByVal CirArc As CircularArc3d) As Double
    ' The arc is rebuilt through the projected start, mid and end points, so its length is
    ' measured in the XY plane; the midpoint fixes which side of the chord the arc lies on.
    Using CirOne As New CircularArc2d(CirArc.StartPoint.To2D, ArcMidPoint(CirArc).To2D, CirArc.EndPoint.To2D)
      Dim PrmOne As Double = CirOne.GetParameterOf(CirOne.StartPoint)
      Dim PrmTwo As Double = CirOne.GetParameterOf(CirOne.EndPoint)
      ArcLength2D = CirOne.GetLength(PrmOne, PrmTwo)
    End Using
  End Function

  ''' <summary>Returns the length of the circular arc component in space which will always be >= that returned by ArcLength2D(PadItm) 06-01-21 </summary>
  <Runtime.CompilerServices.Extension()> Public Function ArcLength3D(ByVal CirArc As CircularArc3d) As Double
    ArcLength3D = CirArc.EndAngle * CirArc.Radius
  End Function

  ''' <summary>Returns the midpoint of CirArc</summary>
  <Runtime.CompilerServices.Extension()> Public Function ArcMidPoint(ByVal CirArc As CircularArc3d) As Point3d
    ArcMidPoint = CirArc.EvaluatePoint(CirArc.EndAngle * 0.5)
  End Function

  <Runtime.CompilerServices.Extension()> Public Function BeginAzimuth(ByVal CirArc As CircularArc3d) As Double
    BeginAzimuth = SupGenMath.Azimuth(CirArc.Center, CirArc.StartPoint)
  End Function

  <Runtime.CompilerServices.Extension()> Public Function BulgeFactor(ByVal CirArc As CircularArc3d) As Double
    ' Bulge is tan(Δ/4), which is replaced by SupGenDouble.Inverted of itself when WhichSide
    ' reports the center on the positive side of the chord.
    BulgeFactor = Math.Tan(CirArc.EndAngle * 0.25) : If SupExtPoint3d.WhichSide(CirArc.Center, CirArc.StartPoint, CirArc.EndPoint) > 0 Then BulgeFactor = SupGenDouble.Inverted(BulgeFactor)
  End Function

  <Runtime.CompilerServices.Extension()> Public Function ChordAzimuth(ByVal CirArc As CircularArc3d) As Double
    ChordAzimuth = SupGenMath.Azimuth(CirArc.StartPoint, CirArc.EndPoint)
  End Function

  <Runtime.CompilerServices.Extension()> Public Function ChordDistance(ByVal CirArc As CircularArc3d) As Double
    ' Radius 10 with EndAngle π/2 gives a chord of 14.142.
    ChordDistance = (2 * CirArc.Radius * Math.Sin(CirArc.EndAngle * 0.5))
  End Function

  <Runtime.CompilerServices.Extension()> Public Function ChordMidPoint(ByVal CirArc As CircularArc3d) As Point3d
    ChordMidPoint = SupExtPoint3d.HalfWayTo(CirArc.StartPoint, CirArc.EndPoint)
  End Function

  <Runtime.CompilerServices.Extension()> Public Function Clockwise(ByVal CirArc As CircularArc3d) As Boolean
    Clockwise = SupExtPoint3d.Clockwise(New List(Of Point3d)({CirArc.StartPoint, CirArc.EndPoint, CirArc.Center}))
  End Function

  <Runtime.CompilerServices.Extension()> Public Function CurveDirection(ByVal CirArc As CircularArc3d) As Double
    CurveDirection = SupGenMath.Azimuth(CirArc.Center, CirArc.EvaluatePoint(CirArc.EndAngle * 0.5))
  End Function

  <Runtime.CompilerServices.Extension()> Public Function DegreeOfCurve(ByVal CirArc As CircularArc3d) As Double
    ' The arc definition applies: the angle that a 100-unit arc subtends, so radius 100 gives
    ' 57.2958 degrees.
    DegreeOfCurve = SupGenConvert.Rad2Deg(100 / CirArc.Radius)
  End Function

  <Runtime.CompilerServices.Extension()> Public Function EndAzimuth(ByVal CirArc As CircularArc3d) As Double
    EndAzimuth = SupGenMath.Azimuth(CirArc.Center, CirArc.EndPoint)
  End Function

  <Runtime.CompilerServices.Extension()> Public Function ExternalDistance(ByVal CirArc As CircularArc3d) As Double
    ' Near a half circle cos(Δ/2) approaches zero and the secant would blow up, so zero is
    ' returned within 1e-8.
    If SupGenDouble.FuzzEqual(CirArc.EndAngle, Math.PI, 0.00000001) Then
      ExternalDistance = 0.0
    Else
      ' R(sec(Δ/2) − 1); radius 10 with EndAngle π/2 gives 4.142.
      ExternalDistance = CirArc.Radius * ((1 / Math.Cos(CirArc.EndAngle * 0.5)) - 1)
    End If
  End Function

  <Runtime.CompilerServices.Extension()> Public Function InteriorAngle(ByVal CirArc As CircularArc3d) As Double
    InteriorAngle = CirArc.EndAngle
  End Function

  <Runtime.CompilerServices.Extension()> Public Function MiddleOrdinate(ByVal CirArc As CircularArc3d) As Double
    ' Radius 10 with EndAngle π/2 gives 2.929.
    MiddleOrdinate = CirArc.Radius * (1 - Math.Cos(CirArc.EndAngle * 0.5))
  End Function

  <Runtime.CompilerServices.Extension()> Public Function Point(ByVal CirArc As CircularArc3d, ByVal DisPrm As Double) As Point3d
    ' DisPrm is a fraction of the sweep: 0 is the start point and 1 is the end point.
    Point = CirArc.EvaluatePoint(CirArc.EndAngle * DisPrm)
  End Function

  ''' <summary>Returns a polyline of Cir with points spaced to represent Cir with a maximum deviation of MidOrd.  Length of Cir is not preserved.  As local roundoff monitored and corrected 02-05-14</summary>
  <Runtime.CompilerServices.Extension()>
  Public Function Points(ByVal CirArc As CircularArc3d, Optional ByVal MidOrd As Double = 0.1) As List(Of Point3d)
    Points = New List(Of Point3d)
    ' The value is the arc length of one chord whose middle ordinate equals MidOrd; for radius 10
    ' and MidOrd 0.1 it is 10 × 2 × acos(0.99) = 2.8306.
    Dim Angle As Double = CirArc.Radius * 2 * SupGenMath.ArcCosine((CirArc.Radius - MidOrd) / CirArc.Radius)
    ' Fix truncates to a whole number of segments; a length of 15.708 / 2.8306 = 5.55 gives 5, so
    ' the increment is π/10.
    Dim Increment As Double = CirArc.EndAngle / Fix(ArcLength3D(CirArc) / Angle)
    ' The loop starts one increment in and stops just short of EndAngle, so only interior points
    ' are returned (4 in the example), and the tolerance keeps roundoff from adding the end point.
    For X As Double = Increment To CirArc.EndAngle - 0.0000001 Step Increment
      Points.Add(CirArc.EvaluatePoint(X))
    Next
  End Function

  <Runtime.CompilerServices.Extension()> Public Function PointOfIntersection(ByVal CirArc As CircularArc3d) As Point3d
    ' Tangents meet only for arcs under a half circle; otherwise the default Point3d is returned.
    If CirArc.EndAngle < Math.PI Then  '20-06-11 was  <= which is foolish for an arc
      Dim E As Double = CirArc.Radius * ((1 / Math.Cos(CirArc.EndAngle * 0.5)) - 1)
      Dim StartPoint = CirArc.EvaluatePoint(CirArc.EndAngle * 0.5)
      ' The point is found by moving outward from mid-arc, along the center-to-midpoint azimuth,
      ' by the external distance.
      PointOfIntersection = SupGenMath.PntPolar(StartPoint, SupGenMath.Azimuth(CirArc.Center, StartPoint), E, Double.MinValue)
    End If
  End Function

  <Runtime.CompilerServices.Extension()> Public Function SecantArea(ByVal CirArc As CircularArc3d) As Double
    SecantArea = Math.Abs(CirArc.Radius * CirArc.Radius * CirArc.EndAngle / 2.0)
  End Function

  <Runtime.CompilerServices.Extension()> Public Function SegmentArea(ByVal CirArc As CircularArc3d) As Double
    ' Radius 10 with EndAngle π/2 gives 50 × (1.5708 − 1) = 28.54.
    SegmentArea = Math.Abs(CirArc.Radius * CirArc.Radius * (CirArc.EndAngle - Math.Sin(CirArc.EndAngle)) / 2.0)
  End Function

  ''' <summary> Returns the slope of a circular arc as delta elevation / arclength2d 06-02-02</summary>
  <Runtime.CompilerServices.Extension()> Public Function Slope(ByVal CirArc As CircularArc3d) As Double
    Dim DltElv As Double = SupGenDouble.Subtract(CirArc.EndPoint.Z, CirArc.StartPoint.Z)
    ' IIf evaluates both branches, so ArcLength2D is computed even when the rise is zero.
    Slope = IIf(DltElv.Equals(0), 0.0, DltElv / ArcLength2D(CirArc))
  End Function

  ''' <summary>
  ''' The caller's arc is replaced only when True is returned.
  ''' </summary>
  <Runtime.CompilerServices.Extension()> Public Function SetWeighted(ByRef CirArc As CircularArc3d, ByVal PntLst As List(Of Point3d), ByVal WgtLst As List(Of Double)) As Boolean
    SetWeighted = False
    ' At least four points are needed, which gives two or more interior points.
    If 3 < PntLst.Count Then
      Dim SrtPnt As Point3d = PntLst(0)
      Dim EndPnt As Point3d = PntLst(PntLst.Count - 1)
      Dim IntLst As New List(Of CircularArc3d)
      ' Each interior point yields one candidate arc through the two end points, so WgtLst needs
      ' at least PntLst.Count − 2 entries, taken in the same order.
      For Knt As Integer = 1 To PntLst.Count - 2
        IntLst.Add(New CircularArc3d(SrtPnt, PntLst(Knt), EndPnt))
      Next
      Dim RadLst As New List(Of Double)
      Dim SumY, SumZ, SumX, SumW As Double
      For Knt As Integer = 0 To IntLst.Count - 1
        Dim Arc As CircularArc3d = IntLst(Knt)
        SumY += Arc.Center.X * WgtLst(Knt)
        SumX += Arc.Center.Y * WgtLst(Knt)
        SumZ += Arc.Center.Z * WgtLst(Knt)
        SumW += WgtLst(Knt)
        RadLst.Add(Arc.Radius)
      Next
      Dim CntInt As Double = SumW
      ' Each sum is divided by the total of the weights.
      Dim SetY As Double = SumX / CntInt
      Dim SetX As Double = SumY / CntInt
      Dim SetZ As Double = SumZ / CntInt
      Dim SetCen As New Point3d(SetX, SetY, SetZ)
      Dim AvgRad As Double = SupGenDouble.Average(RadLst, WgtLst)
      Dim PntOne As Point3d
      Dim PntTwo As Point3d
      ' Circles of the averaged radius about each end meet at the two possible centers, one on
      ' each side of the chord.
      If SupGenMath.PntIntDisDis(SrtPnt, AvgRad, EndPnt, AvgRad, PntOne, PntTwo) Then
        ' The candidate center nearer the weighted-average center is kept.
        Dim SetOne As Point3d = IIf(SupGenMath.Distance(SetCen, PntOne, False) < SupGenMath.Distance(SetCen, PntTwo, False), PntOne, PntTwo)
        Dim HlfWay As Point3d = SupExtPoint3d.HalfWayTo(SrtPnt, EndPnt)
        Dim SetAzm As Double = SupGenMath.Azimuth(SetOne, HlfWay)
        ' Moving one radius from that center toward the chord midpoint gives the new mid-arc
        ' point.
        Dim SetPnt As Point3d = SupGenMath.PntPolar(SetOne, SetAzm, AvgRad, Double.MinValue)
        ' The caller's PntLst is reordered by distance, so its first two points are the nearest
        ' ones used for the elevation.
        SupExtPoint3d.SortByDist(PntLst, SetPnt)
        SupExtPoint3d.SetElevOnGrade(SetPnt, PntLst(0), PntLst(1))
        CirArc = New CircularArc3d(SrtPnt, SetPnt, EndPnt)
        SetWeighted = True
      End If
    End If
  End Function

  <Runtime.CompilerServices.Extension()> Public Function TangentLength(ByVal CirArc As CircularArc3d) As Double
    ' tan(Δ/2) × R; radius 10 with EndAngle π/2 gives 10.
    TangentLength = Math.Abs(Math.Sin(CirArc.EndAngle * 0.5) / Math.Cos(CirArc.EndAngle * 0.5) * CirArc.Radius)
  End Function

  ''' <summary>Returns the circular arc as an arc, lies in the same plain as the parent geometry if any. 04-12-01 </summary>
  <Runtime.CompilerServices.Extension()> Public Function ToArc(ByVal CirArc As CircularArc3d) As Autodesk.AutoCAD.DatabaseServices.Arc
    ' The Arc entity measures angles from its own plane's reference, so the angle of
    ' ReferenceVector in that plane is added to both angles to keep the arc in place.
    Dim Adjust As Double = CirArc.ReferenceVector.AngleOnPlane(New Plane(CirArc.Center, CirArc.Normal))
    ToArc = New Autodesk.AutoCAD.DatabaseServices.Arc(CirArc.Center, CirArc.Normal, CirArc.Radius, CirArc.StartAngle + Adjust, CirArc.EndAngle + Adjust)
  End Function

End Module

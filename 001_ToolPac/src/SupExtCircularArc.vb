Imports Teigha.Geometry

''' <summary> Support extensions for the Teigha.Geometry.CircularArc2d type </summary>
Public Module SupExtCircularArc

    ''' <summary> Returns length of arc </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ArcLength(CirArc As CircularArc2d) As Double
        ' The swept angle is the end angle less the start angle.
        Return (CirArc.EndAngle - CirArc.StartAngle) * CirArc.Radius
    End Function

    ''' <summary> True if points run clockwise </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function Clockwise(CirArc As CircularArc2d) As Boolean
        ' The 2D points are lifted to 3D so the shared point routine can be used, passed in
        ' the order start, end, centre.
        Return _
            SupExtPoint3d.Clockwise _
            (New List(Of Point3d)(New Point3d() {SupExtPoint2d.To3D(CirArc.StartPoint), SupExtPoint2d.To3D(CirArc.EndPoint), SupExtPoint2d.To3D(CirArc.Center)}))
    End Function

    ''' <summary> Returns cotangent of end angle </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ArcCotangent(CirArc As CircularArc3d) As Double
        ' With t = tan(θ/4), (1/t - t)/2 equals cot(θ/2); for θ = π, t = 1 and the result is
        ' 0. A zero end angle makes t zero and the result infinite.
        Dim TanVal As Double = Math.Tan(CirArc.EndAngle * 0.25)
        Return (1.0 / TanVal - TanVal) * 0.5
    End Function

    ''' <summary> Returns length of arc in a 2D view </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ArcLength2D(CirArc As CircularArc3d) As Double
        ' The start, mid and end points are projected to XY and a new arc is fitted through
        ' them, so the three projected points must not be collinear.
        Using TmpArc As New CircularArc2d(CirArc.StartPoint.To2D, CirArc.ArcMidPoint.To2D, CirArc.EndPoint.To2D)
            Dim startAngle As Double = TmpArc.GetParameterOf(TmpArc.StartPoint)
            Dim endAngle As Double = TmpArc.GetParameterOf(TmpArc.EndPoint)
            Return TmpArc.GetLength(startAngle, endAngle)
        End Using
    End Function

    ''' <summary> Returns length of arc</summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ArcLength3D(CirArc As CircularArc3d) As Double
        ' EndAngle is taken as the swept angle; R = 10 and θ = π/2 give 15.708.
        Return CirArc.EndAngle * CirArc.Radius
    End Function

    ''' <summary> Returns point mid arc </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ArcMidPoint(CirArc As CircularArc3d) As Point3d
        ' Evaluating at half the end angle gives the arc's middle, assuming the parameter
        ' starts at zero.
        Return CirArc.EvaluatePoint(CirArc.EndAngle * 0.5)
    End Function

    ''' <summary> Returns azimuth from center to start </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function BeginAzimuth(CirArc As CircularArc3d) As Double
        Return SupGenMath.Azimuth(CirArc.Center, CirArc.StartPoint)
    End Function

    ''' <summary> Returns bulge factor </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function BulgeFactor(CirArc As CircularArc3d) As Double
        ' tan(θ/4) is the bulge magnitude; a half circle gives tan(π/4) = 1. Which side of the
        ' chord the centre lies on decides whether SupGenDouble.Inverted is applied.
        Dim BulVal As Double = Math.Tan(CirArc.EndAngle * 0.25)
        If SupExtPoint3d.WhichSide(CirArc.Center, CirArc.StartPoint, CirArc.EndPoint) > 0 Then
            BulVal = SupGenDouble.Inverted(BulVal)
        End If
        Return BulVal
    End Function

    ''' <summary> Returns azimuth from start to end </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ChordAzimuth(CirArc As CircularArc3d) As Double
        Return SupGenMath.Azimuth(CirArc.StartPoint, CirArc.EndPoint)
    End Function

    ''' <summary> Returns distance from the start to the end point </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ChordDistance(CirArc As CircularArc3d) As Double
        ' 2R·sin(θ/2); R = 10 and θ = π/3 give a chord of 10.
        Return 2 * CirArc.Radius * Math.Sin(CirArc.EndAngle * 0.5)
    End Function

    ''' <summary> Returns half way from the start to the end point </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ChordMidPoint(CirArc As CircularArc3d) As Point3d
        Return CirArc.StartPoint.HalfWayTo(CirArc.EndPoint)
    End Function

    ''' <summary> True if points run clockwise </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function Clockwise(CirArc As CircularArc3d) As Boolean
        Return _
            SupExtPoint3d.Clockwise _
            (New List(Of Point3d)(New Point3d() {CirArc.StartPoint, CirArc.EndPoint, CirArc.Center}))
    End Function

    ''' <summary> Returns the curve direction at mid point </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function CurveDirection(CirArc As CircularArc3d) As Double
        ' This is the radial direction from the centre to the mid point, not the tangent
        ' there.
        Return SupGenMath.Azimuth(CirArc.Center, CirArc.EvaluatePoint(CirArc.EndAngle * 0.5))
    End Function

    ''' <summary>Calculates the rate of change of direction of a curve per unit length </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function DegreeOfCurve(CirArc As CircularArc3d) As Double
        ' Arc definition: the angle subtended by 100 units of arc, so R = 100 gives 1 radian,
        ' about 57.2958 degrees.
        Return SupGenConvert.Rad2Deg(100.0 / CirArc.Radius)
    End Function

    ''' <summary> Returns azimuth from center to end </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function EndAzimuth(CirArc As CircularArc3d) As Double
        Return SupGenMath.Azimuth(CirArc.Center, CirArc.EndPoint)
    End Function

    ''' <summary> Returns external distance from point of intersection to the mid point </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ExternalDistance(CirArc As CircularArc3d) As Double
        ' At a half circle cos(θ/2) is zero and the secant is unbounded, so that case returns
        ' 0.
        If SupGenDouble.FuzzEqual(CirArc.EndAngle, Math.PI, 0.00000001) Then
            Return 0.0
        Else
            ' R·(sec(θ/2) - 1); R = 10 and θ = π/2 give 10·(1.4142 - 1) = 4.142.
            Return CirArc.Radius * ((1.0 / Math.Cos(CirArc.EndAngle * 0.5)) - 1.0)
        End If
    End Function

    ''' <summary> Returns interior angle </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function InteriorAngle(CirArc As CircularArc3d) As Double
        Return CirArc.EndAngle
    End Function

    ''' <summary> Returns middle ordinate </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function MiddleOrdinate(CirArc As CircularArc3d) As Double
        ' R·(1 - cos(θ/2)); R = 10 and θ = π/2 give 2.929.
        Return CirArc.Radius * (1.0 - Math.Cos(CirArc.EndAngle * 0.5))
    End Function

    ''' <summary> Returns a defined point on an arc </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function Point(CirArc As CircularArc3d, DisPrm As Double) As Point3d
        ' DisPrm is a fraction of the end angle: 0 gives the start, 0.5 the middle and 1 the
        ' end.
        Return CirArc.EvaluatePoint(CirArc.EndAngle * DisPrm)
    End Function

    ''' <summary> Returns a list of points at defined ordinate along a arc </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function Points(CirArc As CircularArc3d, Optional MidOrd As Double = 0.1) As List(Of Point3d)
        Dim TmpLst As New List(Of Point3d)
        ' Arc length of one step whose middle ordinate equals MidOrd; R = 100 and MidOrd = 0.1
        ' give 2·100·acos(0.999), about 8.944.
        Dim tmpChord As Double = CirArc.Radius * 2.0 * SupGenMath.ArcCosine((CirArc.Radius - MidOrd) / CirArc.Radius)
        ' The step count is truncated, so the steps come out slightly longer than planned. A
        ' 157.08 arc gives Fix(17.56) = 17 steps. When the arc is shorter than one step, Fix
        ' gives 0, the step becomes infinite and the list comes back empty.
        Dim tmpParameter As Double = CirArc.EndAngle / Fix(ArcLength3D(CirArc) / tmpChord)
        ' The loop starts one step in and stops just short of EndAngle, so the start and end
        ' points are never included. 17 steps yield 16 points.
        For indx As Double = tmpParameter To CirArc.EndAngle - 0.0000001 Step tmpParameter
            TmpLst.Add(CirArc.EvaluatePoint(indx))
        Next
        Return TmpLst
    End Function

    ''' <summary> Returns a point of intersection </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function PointOfIntersection(CirArc As CircularArc3d) As Point3d
        ' For angles of π or more no value is assigned, so the default Point3d at the origin
        ' is returned.
        If CirArc.EndAngle < Math.PI Then
            Dim extDis As Double = CirArc.Radius * ((1.0 / Math.Cos(CirArc.EndAngle * 0.5)) - 1.0)
            Dim MidPnt As Point3d = CirArc.EvaluatePoint(CirArc.EndAngle * 0.5)
            ' The tangents meet on the radial line through the mid point, one external
            ' distance beyond it.
            Return SupGenMath.PntPolar(MidPnt, SupGenMath.Azimuth(CirArc.Center, MidPnt), extDis, Double.MinValue)
        End If
    End Function

    ''' <summary> Returns the area of the pie slice </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function SecantArea(CirArc As CircularArc3d) As Double
        ' R²θ/2; R = 10 and θ = π/2 give 78.54.
        Return Math.Abs(CirArc.Radius * CirArc.Radius * CirArc.EndAngle / 2.0)
    End Function

    ''' <summary> Returns the area of the segment </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function SegmentArea(CirArc As CircularArc3d) As Double
        ' R²(θ - sinθ)/2; R = 10 and θ = π/2 give 28.54.
        Return Math.Abs(CirArc.Radius * CirArc.Radius * (CirArc.EndAngle - Math.Sin(CirArc.EndAngle)) / 2.0)
    End Function

    ''' <summary> Returns the slope </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function Slope(CirArc As CircularArc3d) As Double
        Dim elevDel As Double = SupGenDouble.Subtract(CirArc.EndPoint.Z, CirArc.StartPoint.Z)
        ' If evaluates only the chosen branch, so ArcLength2D is skipped when the rise is zero.
        Return If(elevDel.Equals(0.0), 0.0, elevDel / ArcLength2D(CirArc))
    End Function

    ''' <summary> Set the arc using location and weight </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function SetWeighted _
        (ByRef CirArc As CircularArc3d, PntLst As List(Of Point3d), WgtLst As List(Of Double)) As Boolean
        SetWeighted = False
        ' At least four points are needed, so there are at least two interior points to fit.
        ' Otherwise the method returns False and CirArc is left unchanged.
        If PntLst.Count > 3 Then
            Dim StartPnt As Point3d = PntLst(0)
            Dim EndPnt As Point3d = PntLst.Last
            Dim TanArc As New List(Of CircularArc3d)
            ' Each interior point defines its own arc through the fixed start and end points.
            For Each Pnt In PntLst.GetRange(1, PntLst.Count - 2)
                TanArc.Add(New CircularArc3d(StartPnt, Pnt, EndPnt))
            Next
            Dim radLst As New List(Of Double)
            Dim XValTot As Double = 0.0
            Dim YValTot As Double = 0.0
            Dim ZValTot As Double = 0.0
            For indx As Integer = 0 To TanArc.Count - 1
                Dim tmpArc As CircularArc3d = TanArc(indx)
                ' WgtLst(indx) pairs with PntLst(indx + 1), so WgtLst needs at least
                ' PntLst.Count - 2 entries.
                XValTot += tmpArc.Center.X * WgtLst(indx)
                YValTot += tmpArc.Center.Y * WgtLst(indx)
                ZValTot += tmpArc.Center.Z * WgtLst(indx)
                radLst.Add(tmpArc.Radius)
            Next
            ' The weighted sums are divided by the total of the weights.
            Dim tmpCnt As Double = WgtLst.GetRange(0, TanArc.Count).Sum()
            Dim CenYVal As Double = YValTot / tmpCnt
            Dim CenXVal As Double = XValTot / tmpCnt
            Dim CenZVal As Double = ZValTot / tmpCnt
            Dim CenPnt As New Point3d(CenXVal, CenYVal, CenZVal)
            Dim radAvg As Double = SupGenDouble.Average(radLst, WgtLst)
            Dim NewPnt1 As Point3d = Nothing
            Dim NewPnt2 As Point3d = Nothing
            ' Circles of the average radius about the start and end points meet at the two
            ' possible centres. If they do not meet, the method returns False.
            If SupGenMath.PntIntDisDis(StartPnt, radAvg, EndPnt, radAvg, NewPnt1, NewPnt2) Then
                Dim NewPnt1Dis As Double = SupGenMath.Distance(CenPnt, NewPnt1, False)
                Dim NewPnt2Dis As Double = SupGenMath.Distance(CenPnt, NewPnt2, False)
                ' Of the two candidate centres, the one nearer the weighted centre is kept.
                Dim tmpPnt As Point3d = IIf(NewPnt1Dis < NewPnt2Dis, NewPnt1, NewPnt2)
                CenPnt = tmpPnt
                Dim micPnt As Point3d = SupExtPoint3d.HalfWayTo(StartPnt, EndPnt)
                Dim micAzm As Double = SupGenMath.Azimuth(CenPnt, micPnt)
                ' The new mid point sits on the average radius, in line with the chord
                ' midpoint.
                Dim MidPnt As Point3d = SupGenMath.PntPolar(CenPnt, micAzm, radAvg, Double.MinValue)
                Dim SrtLst As New List(Of Point3d)(PntLst)
                SupExtPoint3d.SortByDist(SrtLst, MidPnt)
                ' After sorting by distance from MidPnt, the first two list entries supply its
                ' elevation.
                SupExtPoint3d.SetElevOnGrade(MidPnt, SrtLst(0), SrtLst(1))
                CirArc = New CircularArc3d(StartPnt, MidPnt, EndPnt)
                SetWeighted = True
            End If
        End If
    End Function

    ''' <summary> Returns the length of the arc tangent </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function TangentLength(CirArc As CircularArc3d) As Double
        Return Math.Abs((Math.Sin(CirArc.EndAngle * 0.5) / Math.Cos(CirArc.EndAngle * 0.5)) * CirArc.Radius)
    End Function

    ''' <summary> Returns an arc entity equivalent to circular arc </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ToArc(CirArc As CircularArc3d) As Teigha.DatabaseServices.Arc
        ' Arc entity angles are measured from the plane's X axis, so the reference vector's
        ' angle is added. A reference at π/2 turns 0..π/2 into π/2..π.
        Dim refAngle As Double = CirArc.ReferenceVector.AngleOnPlane((New Plane(CirArc.Center, CirArc.Normal)))
        Return New Teigha.DatabaseServices.Arc(CirArc.Center, CirArc.Normal, CirArc.Radius, CirArc.StartAngle + refAngle, CirArc.EndAngle + refAngle)
    End Function

End Module

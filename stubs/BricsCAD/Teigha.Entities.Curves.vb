' Stand-in for the host's curve entities (Teigha.DatabaseServices): the Curve base with its measuring, Line, Circle, Arc,
' Ellipse, Spline, Xline, Ray, DBPoint, Face, Solid. Real math: every curve gives its pieces (straight segments and circular
' arcs) and the base class measures, intersects and projects on them. Polylines are in Teigha.Entities.Polylines.vb.
Imports Teigha.Geometry
Imports Teigha.Runtime

Namespace Teigha.DatabaseServices

    Public Enum Intersect
        OnBothOperands = 0
        ExtendThis = 1
        ExtendArgument = 2
        ExtendBoth = 3
    End Enum

    ''' Geometry shared by the curve types.
    Friend Module CurveMath
        Public Const Tol As Double = 0.000001
        Public Const TwoPi As Double = 2 * Math.PI

        ' The object coordinate system of a normal (arbitrary axis algorithm).
        Public Function OcsX(n As Vector3d) As Vector3d
            Return n.GetPerpendicularVector()
        End Function
        Public Function OcsY(n As Vector3d) As Vector3d
            Return n.GetNormal().CrossProduct(OcsX(n))
        End Function
        Public Function ToWcs(x As Double, y As Double, z As Double, n As Vector3d) As Point3d
            Return Point3d.Origin + OcsX(n) * x + OcsY(n) * y + n.GetNormal() * z
        End Function
        Public Function ToOcs(p As Point3d, n As Vector3d) As Point3d
            Dim v As Vector3d = p.GetAsVector()
            Return New Point3d(v.DotProduct(OcsX(n)), v.DotProduct(OcsY(n)), v.DotProduct(n.GetNormal()))
        End Function
        ' Angle of v in the plane of n, from the OCS X axis, in [0, 2pi).
        Public Function OcsAngle(v As Vector3d, n As Vector3d) As Double
            Return Norm(Math.Atan2(v.DotProduct(OcsY(n)), v.DotProduct(OcsX(n))))
        End Function
        Public Function Norm(a As Double) As Double
            a = a Mod TwoPi
            If a < 0 Then a += TwoPi
            Return a
        End Function
        ' True when the transform turns a right-handed system into a left-handed one (a mirror).
        Public Function Mirrors(m As Matrix3d) As Boolean
            Dim x = Vector3d.XAxis.TransformBy(m), y = Vector3d.YAxis.TransformBy(m), z = Vector3d.ZAxis.TransformBy(m)
            Return x.CrossProduct(y).DotProduct(z) < 0
        End Function
        ' Normal of the plane through the points (Newell's method); Z when they are collinear.
        Public Function PlaneNormal(pts As IList(Of Point3d)) As Vector3d
            Dim nx, ny, nz As Double
            For i = 0 To pts.Count - 1
                Dim a = pts(i), b = pts((i + 1) Mod pts.Count)
                nx += (a.Y - b.Y) * (a.Z + b.Z) : ny += (a.Z - b.Z) * (a.X + b.X) : nz += (a.X - b.X) * (a.Y + b.Y)
            Next
            Dim n As New Vector3d(nx, ny, nz)
            Return If(n.Length < 0.000000001, Vector3d.ZAxis, n.GetNormal())
        End Function
        ' The point moved along dir onto the plane.
        Public Function ProjectOn(p As Point3d, pl As Plane, dir As Vector3d) As Point3d
            Dim d = dir.DotProduct(pl.Normal)
            If Math.Abs(d) <= 0.000000000001 Then Return p
            Return p + dir * (p.GetVectorTo(pl.PointOnPlane).DotProduct(pl.Normal) / d)
        End Function
        Public Function IsFlat(pts As IList(Of Point3d)) As Boolean
            If pts.Count < 4 Then Return True
            Dim n = PlaneNormal(pts)
            Return pts.All(Function(p) Math.Abs(pts(0).GetVectorTo(p).DotProduct(n)) <= Tol)
        End Function

        ' Points where two pieces meet; low/high allow each piece beyond its start/end (an arc then is its whole circle).
        Public Function Meet(a As CurveSeg, aLow As Boolean, aHigh As Boolean, b As CurveSeg, bLow As Boolean, bHigh As Boolean) As List(Of Point3d)
            Dim cands As New List(Of Point3d)
            If Not a.IsArc AndAlso Not b.IsArc Then
                Dim d1 = a.P0.GetVectorTo(a.P1), d2 = b.P0.GetVectorTo(b.P1), r = a.P0.GetVectorTo(b.P0)
                Dim a11 = d1.DotProduct(d1), a12 = d1.DotProduct(d2), a22 = d2.DotProduct(d2)
                Dim det = a12 * a12 - a11 * a22
                If Math.Abs(det) > 0.000000000001 * a11 * a22 Then
                    Dim t = (-d1.DotProduct(r) * a22 + a12 * d2.DotProduct(r)) / det
                    Dim u = (a11 * d2.DotProduct(r) - a12 * d1.DotProduct(r)) / det
                    Dim pa = a.PointAt(t)
                    If pa.DistanceTo(b.PointAt(u)) <= Tol Then cands.Add(pa)
                End If
            ElseIf a.IsArc AndAlso b.IsArc Then
                If a.Normal.CrossProduct(b.Normal).Length <= 0.000000001 AndAlso Math.Abs(a.Center.GetVectorTo(b.Center).DotProduct(a.Normal)) <= Tol Then
                    Dim cc = a.Center.GetVectorTo(b.Center)
                    Dim d = cc.Length
                    If d > Tol AndAlso d <= a.Radius + b.Radius + Tol AndAlso d >= Math.Abs(a.Radius - b.Radius) - Tol Then
                        Dim x = (a.Radius * a.Radius - b.Radius * b.Radius + d * d) / (2 * d)
                        Dim h = Math.Sqrt(Math.Max(0, a.Radius * a.Radius - x * x))
                        Dim basePt = a.Center + cc * (x / d)
                        Dim perp = a.Normal.CrossProduct(cc).GetNormal()
                        cands.Add(basePt + perp * h)
                        If h > Tol Then cands.Add(basePt - perp * h)
                    End If
                End If
            Else
                Dim ln = If(a.IsArc, b, a), arc = If(a.IsArc, a, b)
                Dim dir = ln.P0.GetVectorTo(ln.P1)
                If dir.Length > 0 Then
                    Dim dn = dir.DotProduct(arc.Normal)
                    If Math.Abs(dn) > 0.000000001 * dir.Length Then
                        Dim p = ln.P0 + dir * (ln.P0.GetVectorTo(arc.Center).DotProduct(arc.Normal) / dn)
                        If Math.Abs(p.DistanceTo(arc.Center) - arc.Radius) <= Tol Then cands.Add(p)
                    ElseIf Math.Abs(ln.P0.GetVectorTo(arc.Center).DotProduct(arc.Normal)) <= Tol Then
                        Dim w = arc.Center.GetVectorTo(ln.P0)
                        Dim qa = dir.DotProduct(dir), qb = 2 * dir.DotProduct(w), qc = w.DotProduct(w) - arc.Radius * arc.Radius
                        Dim disc = qb * qb - 4 * qa * qc
                        If disc >= -Tol * qa Then
                            Dim s = Math.Sqrt(Math.Max(0, disc))
                            cands.Add(ln.P0 + dir * ((-qb - s) / (2 * qa)))
                            If s > Tol * Math.Sqrt(qa) Then cands.Add(ln.P0 + dir * ((-qb + s) / (2 * qa)))
                        End If
                    End If
                End If
            End If
            Return cands.Where(Function(p) a.Covers(p, aLow, aHigh) AndAlso b.Covers(p, bLow, bHigh)).ToList()
        End Function
    End Module

    ''' One piece of a curve: a straight segment P0-P1, or a circular arc about Center in the plane of Normal from angle A0
    ''' (measured from RefX) through Sweep radians (negative = clockwise about Normal). The curve's parameter runs from Par0
    ''' to Par1 over the piece, in proportion to its length. ExtStart/ExtEnd: the piece goes on without end (xline, ray).
    Friend Class CurveSeg
        Public IsArc, ExtStart, ExtEnd As Boolean
        Public P0, P1, Center As Point3d
        Public Normal, RefX As Vector3d
        Public Radius, A0, Sweep, Par0, Par1 As Double

        Public Shared Function Line(a As Point3d, b As Point3d, par0 As Double, par1 As Double) As CurveSeg
            Return New CurveSeg With {.P0 = a, .P1 = b, .Par0 = par0, .Par1 = par1}
        End Function
        Public Shared Function Arc(center As Point3d, normal As Vector3d, refX As Vector3d, radius As Double, a0 As Double, sweep As Double, par0 As Double, par1 As Double) As CurveSeg
            Dim s As New CurveSeg With {.IsArc = True, .Center = center, .Normal = normal.GetNormal(), .RefX = refX.GetNormal(),
                .Radius = radius, .A0 = a0, .Sweep = sweep, .Par0 = par0, .Par1 = par1}
            s.P0 = s.PointAt(0) : s.P1 = s.PointAt(1)
            Return s
        End Function
        ' From a to b in the plane of normal; bulge = tan(included angle / 4), positive turning counterclockwise about normal.
        Public Shared Function Bulged(a As Point3d, b As Point3d, bulge As Double, normal As Vector3d, par0 As Double, par1 As Double) As CurveSeg
            If Math.Abs(bulge) < 0.000000000001 OrElse a.IsEqualTo(b) Then Return Line(a, b, par0, par1)
            Dim theta = 4 * Math.Atan(bulge)
            Dim chord = a.GetVectorTo(b)
            Dim left = normal.GetNormal().CrossProduct(chord).GetNormal()
            Dim center = a + chord * 0.5 + left * (chord.Length / 2 / Math.Tan(theta / 2))
            Dim s = Arc(center, normal, center.GetVectorTo(a), center.DistanceTo(a), 0, theta, par0, par1)
            s.P0 = a : s.P1 = b
            Return s
        End Function
        Public ReadOnly Property YAxis As Vector3d
            Get
                Return Normal.CrossProduct(RefX)
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return If(IsArc, Math.Abs(Sweep) * Radius, P0.DistanceTo(P1))
            End Get
        End Property
        ' Signed bulge of an arc piece.
        Public ReadOnly Property Bulge As Double
            Get
                Return If(IsArc, Math.Tan(Sweep / 4), 0)
            End Get
        End Property
        Public Function PointAt(f As Double) As Point3d
            If Not IsArc Then Return P0 + P0.GetVectorTo(P1) * f
            Dim a = A0 + Sweep * f
            Return Center + (RefX * Math.Cos(a) + YAxis * Math.Sin(a)) * Radius
        End Function
        ' Derivative of the point by f.
        Public Function TangentAt(f As Double) As Vector3d
            If Not IsArc Then Return P0.GetVectorTo(P1)
            Dim a = A0 + Sweep * f
            Return (RefX * -Math.Sin(a) + YAxis * Math.Cos(a)) * (Radius * Sweep)
        End Function
        Public Function ParamAt(f As Double) As Double
            Return Par0 + f * (Par1 - Par0)
        End Function
        ' Fraction along an arc of the point's angle, turning the arc's way from its start: [0, 2pi/|Sweep|).
        Private Function ArcFraction(p As Point3d) As Double
            Dim v = Center.GetVectorTo(p)
            Dim d = Norm((Math.Atan2(v.DotProduct(YAxis), v.DotProduct(RefX)) - A0) * Math.Sign(Sweep))
            If TwoPi - d <= Tol / Math.Max(Radius, Tol) Then d = 0
            Return d / Math.Abs(Sweep)
        End Function
        ' Fraction of the piece's point nearest to p; low/high allow going beyond the start/end.
        Public Function NearestF(p As Point3d, low As Boolean, high As Boolean) As Double
            low = low OrElse ExtStart : high = high OrElse ExtEnd
            If IsArc Then
                Dim f = ArcFraction(p)
                If f <= 1 OrElse low OrElse high Then Return f
                Return If(p.DistanceTo(P0) <= p.DistanceTo(P1), 0, 1)
            End If
            Dim d = P0.GetVectorTo(P1)
            Dim l2 = d.DotProduct(d)
            If l2 = 0 Then Return 0
            Dim t = P0.GetVectorTo(p).DotProduct(d) / l2
            If t < 0 AndAlso Not low Then t = 0
            If t > 1 AndAlso Not high Then t = 1
            Return t
        End Function
        ' Whether a point that lies on the piece's line or circle is within the piece.
        Public Function Covers(p As Point3d, low As Boolean, high As Boolean) As Boolean
            low = low OrElse ExtStart : high = high OrElse ExtEnd
            If IsArc Then Return low OrElse high OrElse ArcFraction(p) * Length <= 1 * Length + Tol
            Dim t = NearestF(p, True, True)
            Return (low OrElse t * Length >= -Tol) AndAlso (high OrElse (t - 1) * Length <= Tol)
        End Function
        ' Points that bound the piece: its ends and, for an arc, its extreme points along the world axes.
        Public Iterator Function Bounds() As IEnumerable(Of Point3d)
            Yield P0
            Yield P1
            If Not IsArc Then Return
            For Each ax In {Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis}
                Dim a = Math.Atan2(YAxis.DotProduct(ax), RefX.DotProduct(ax))
                For Each ang In {a, a + Math.PI}
                    Dim d = Norm((ang - A0) * Math.Sign(Sweep))
                    If d <= Math.Abs(Sweep) Then Yield PointAt(d / Math.Abs(Sweep))
                Next
            Next
        End Function
        Public Function Offset(d As Double, planeNormal As Vector3d) As CurveSeg
            If IsArc Then
                Dim r = Radius + If(Sweep > 0, d, -d) * Math.Sign(Normal.DotProduct(planeNormal))
                Return Arc(Center, Normal, RefX, r, A0, Sweep, Par0, Par1)
            End If
            Dim side = P0.GetVectorTo(P1).CrossProduct(planeNormal).GetNormal() * d
            Return Line(P0 + side, P1 + side, Par0, Par1)
        End Function
    End Class

    Partial Public Class Entity
        ''' The pieces that other entities intersect with; entities without curve geometry give none.
        Friend Overridable Function IntersectSegs() As List(Of CurveSeg)
            Return New List(Of CurveSeg)
        End Function
        ''' Closed outlines do not extend.
        Friend Overridable ReadOnly Property IsClosedOutline As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The two graphics-system markers are ignored here, so both entities are always
        ''' intersected as a whole. In the host, non-zero markers limit the test to the marked
        ''' subentities. Ellipses and splines meet only through the straight pieces they give here,
        ''' so their intersection points lie on chords or on the fit-point polygon rather than on
        ''' the true curve.
        ''' </summary>
        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, points As Point3dCollection, thisGraphicSystemMarker As IntPtr, otherGraphicSystemMarker As IntPtr)
            Dim mine = IntersectSegs(), theirs = entityPointer.IntersectSegs()
            Dim extMe = (intersectType = Intersect.ExtendThis OrElse intersectType = Intersect.ExtendBoth) AndAlso Not IsClosedOutline
            Dim extOther = (intersectType = Intersect.ExtendArgument OrElse intersectType = Intersect.ExtendBoth) AndAlso Not entityPointer.IsClosedOutline
            For i = 0 To mine.Count - 1
                For j = 0 To theirs.Count - 1
                    For Each p In Meet(mine(i), extMe AndAlso i = 0, extMe AndAlso i = mine.Count - 1, theirs(j), extOther AndAlso j = 0, extOther AndAlso j = theirs.Count - 1)
                        If Not points.Any(Function(q) q.DistanceTo(p) <= Tol) Then points.Add(p)
                    Next
                Next
            Next
        End Sub
        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, points As Point3dCollection, thisGraphicSystemMarker As Long, otherGraphicSystemMarker As Long)
            IntersectWith(entityPointer, intersectType, points, New IntPtr(thisGraphicSystemMarker), New IntPtr(otherGraphicSystemMarker))
        End Sub

        ''' Planar: its bounding points lie in one plane; curve types give their own.
        Public Overridable ReadOnly Property IsPlanar As Boolean
            Get
                Return IsFlat(BoundingPoints().ToList())
            End Get
        End Property

        ''' Breaks the entity into simpler entities added to entitySet; each explodable type gives its own.
        Public Overridable Sub Explode(entitySet As DBObjectCollection)
            Throw New Teigha.Runtime.Exception(ErrorStatus.NotApplicable, "eNotApplicable")
        End Sub
    End Class

    ''' Base of the curves: measures along the pieces that each curve type gives.
    Partial Public Class Curve
        Inherits Entity

        Friend Overridable Function Segs() As List(Of CurveSeg)
            Return New List(Of CurveSeg)
        End Function
        Friend Overrides Function IntersectSegs() As List(Of CurveSeg)
            Return Segs()
        End Function
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Return Segs().SelectMany(Function(s) s.Bounds()).ToList()
        End Function
        Friend Overrides ReadOnly Property IsClosedOutline As Boolean
            Get
                Return Closed
            End Get
        End Property
        Private Function NonEmptySegs() As List(Of CurveSeg)
            Dim s = Segs()
            If s.Count = 0 Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "eDegenerateGeometry")
            Return s
        End Function
        ' The piece holding a parameter, and the fraction along it.
        Private Function SegAt(param As Double, ByRef f As Double) As CurveSeg
            Dim s = NonEmptySegs()
            If param < s(0).Par0 - Tol OrElse param > s(s.Count - 1).Par1 + Tol Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidInput")
            For Each g In s
                If param <= g.Par1 OrElse g Is s(s.Count - 1) Then
                    f = If(g.Par1 = g.Par0, 0, (param - g.Par0) / (g.Par1 - g.Par0))
                    Return g
                End If
            Next
            Return Nothing
        End Function
        ' The nearest point of the curve, its piece and the fraction along it.
        Private Function Nearest(p As Point3d, extend As Boolean, ByRef seg As CurveSeg, ByRef f As Double) As Point3d
            Dim s = NonEmptySegs()
            Dim ext = extend AndAlso Not Closed
            Dim best = Double.MaxValue, res As Point3d
            For i = 0 To s.Count - 1
                Dim t = s(i).NearestF(p, ext AndAlso i = 0, ext AndAlso i = s.Count - 1)
                Dim q = s(i).PointAt(t)
                If q.DistanceTo(p) < best - 0.000000000001 Then best = q.DistanceTo(p) : res = q : seg = s(i) : f = t
            Next
            Return res
        End Function

        Public Overridable ReadOnly Property StartParam As Double
            Get
                Return NonEmptySegs()(0).Par0
            End Get
        End Property
        Public Overridable ReadOnly Property EndParam As Double
            Get
                Dim s = NonEmptySegs()
                Return s(s.Count - 1).Par1
            End Get
        End Property
        Public Property StartPoint As Point3d
            Get
                Return NonEmptySegs()(0).P0
            End Get
            Set(value As Point3d)
                MoveEnd(False, value)
            End Set
        End Property
        Public Property EndPoint As Point3d
            Get
                Dim s = NonEmptySegs()
                Return s(s.Count - 1).P1
            End Get
            Set(value As Point3d)
                MoveEnd(True, value)
            End Set
        End Property
        ''' Moves the start (or end) of the curve to a point; each curve type that can gives its own.
        Friend Overridable Sub MoveEnd(atEnd As Boolean, p As Point3d)
            Throw New Teigha.Runtime.Exception(ErrorStatus.NotApplicable, "eNotApplicable")
        End Sub
        Public ReadOnly Property Closed As Boolean
            Get
                Return IsClosedCore()
            End Get
        End Property
        ''' Closed: the curve ends where it starts (polylines say it by their own flag).
        Friend Overridable Function IsClosedCore() As Boolean
            Dim s = Segs()
            Return s.Count > 0 AndAlso s.Sum(Function(g) g.Length) > Tol AndAlso s(0).P0.DistanceTo(s(s.Count - 1).P1) <= Tol
        End Function
        Public Overridable ReadOnly Property IsPeriodic As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property IsPlanar As Boolean
            Get
                Return True
            End Get
        End Property
        ''' Area enclosed by the curve, closed by a straight line from its end to its start.
        Public Overridable ReadOnly Property Area As Double
            Get
                Dim s = Segs()
                If s.Count = 0 Then Return 0
                Dim acc As New Vector3d(0, 0, 0)
                For Each g In s
                    acc += g.P0.GetAsVector().CrossProduct(g.P1.GetAsVector()) * 0.5
                    If g.IsArc Then
                        Dim th = Math.Abs(g.Sweep)
                        acc += g.Normal * (Math.Sign(g.Sweep) * g.Radius * g.Radius / 2 * (th - Math.Sin(th)))
                    End If
                Next
                acc += s(s.Count - 1).P1.GetAsVector().CrossProduct(s(0).P0.GetAsVector()) * 0.5
                Return acc.Length
            End Get
        End Property
        Friend ReadOnly Property TotalLength As Double
            Get
                Return Segs().Sum(Function(g) g.Length)
            End Get
        End Property

        Public Overridable Function GetPointAtParameter(value As Double) As Point3d
            Dim f As Double
            Return SegAt(value, f).PointAt(f)
        End Function
        Public Function GetParameterAtPoint(point As Point3d) As Double
            Dim seg As CurveSeg = Nothing, f As Double
            Dim q = Nearest(point, False, seg, f)
            If q.DistanceTo(point) > Tol Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidInput")
            Return seg.ParamAt(f)
        End Function
        Public Function GetDistanceAtParameter(value As Double) As Double
            Dim f As Double
            Dim seg = SegAt(value, f)
            Dim d = 0.0
            For Each g In Segs()
                If g.Par0 = seg.Par0 AndAlso g.Par1 = seg.Par1 Then Exit For
                d += g.Length
            Next
            Return d + f * seg.Length
        End Function
        Public Function GetParameterAtDistance(dist As Double) As Double
            Dim s = NonEmptySegs()
            If dist < -Tol OrElse dist > TotalLength + Tol Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidInput")
            For Each g In s
                If dist <= g.Length OrElse g Is s(s.Count - 1) Then Return g.ParamAt(If(g.Length = 0, 0, Math.Max(0, Math.Min(1, dist / g.Length))))
                dist -= g.Length
            Next
            Return EndParam
        End Function
        Public Function GetPointAtDist(value As Double) As Point3d
            Return GetPointAtParameter(GetParameterAtDistance(value))
        End Function
        Public Function GetDistAtPoint(point As Point3d) As Double
            Return GetDistanceAtParameter(GetParameterAtPoint(point))
        End Function
        Public Function GetClosestPointTo(givenPoint As Point3d, extend As Boolean) As Point3d
            Dim seg As CurveSeg = Nothing, f As Double
            Return Nearest(givenPoint, extend, seg, f)
        End Function
        ''' The curve point whose projection along direction comes nearest to the projection of givenPoint.
        Public Function GetClosestPointTo(givenPoint As Point3d, direction As Vector3d, extend As Boolean) As Point3d
            Dim dn = direction.GetNormal()
            Dim flat = Function(q As Point3d) As Double
                           Dim v = givenPoint.GetVectorTo(q)
                           Return (v - dn * v.DotProduct(dn)).Length
                       End Function
            Dim s = NonEmptySegs()
            Dim ext = extend AndAlso Not Closed
            Dim best = Double.MaxValue, res As Point3d
            For i = 0 To s.Count - 1
                Dim g = s(i)
                Dim lo = If(ext AndAlso i = 0 AndAlso Not g.IsArc, -1000.0, 0.0), hi = If(ext AndAlso i = s.Count - 1 AndAlso Not g.IsArc, 1001.0, 1.0)
                Dim bestT = lo, bestD = Double.MaxValue
                For k = 0 To 64
                    Dim t = lo + (hi - lo) * k / 64
                    Dim dd = flat(g.PointAt(t))
                    If dd < bestD Then bestD = dd : bestT = t
                Next
                Dim a = Math.Max(lo, bestT - (hi - lo) / 64), b = Math.Min(hi, bestT + (hi - lo) / 64)
                For k = 1 To 100
                    Dim m1 = a + (b - a) / 3, m2 = b - (b - a) / 3
                    If flat(g.PointAt(m1)) <= flat(g.PointAt(m2)) Then b = m2 Else a = m1
                Next
                Dim q = g.PointAt((a + b) / 2)
                If flat(q) < best Then best = flat(q) : res = q
            Next
            Return res
        End Function
        Public Function GetFirstDerivative(value As Double) As Vector3d
            Dim f As Double
            Dim seg = SegAt(value, f)
            Return If(seg.Par1 = seg.Par0, seg.TangentAt(f), seg.TangentAt(f) / (seg.Par1 - seg.Par0))
        End Function
        Public Function GetFirstDerivative(point As Point3d) As Vector3d
            Return GetFirstDerivative(GetParameterAtPoint(point))
        End Function

        ''' Pieces of the curve between parameters (for a closed curve, b below a runs on through the end).
        Friend Function SegsBetween(a As Double, b As Double) As List(Of CurveSeg)
            Dim res As New List(Of CurveSeg)
            Dim s = NonEmptySegs()
            Dim ranges As New List(Of Double())
            If b >= a Then
                ranges.Add({a, b})
            Else
                ranges.Add({a, EndParam}) : ranges.Add({StartParam, b})
            End If
            For Each rg In ranges
                For Each g In s
                    Dim lo = Math.Max(rg(0), g.Par0), hi = Math.Min(rg(1), g.Par1)
                    If hi - lo <= 0.000000000001 AndAlso Not (g.Par1 = g.Par0 AndAlso lo = hi) Then Continue For
                    Dim f0 = If(g.Par1 = g.Par0, 0, (lo - g.Par0) / (g.Par1 - g.Par0)), f1 = If(g.Par1 = g.Par0, 1, (hi - g.Par0) / (g.Par1 - g.Par0))
                    If g.IsArc Then
                        res.Add(CurveSeg.Arc(g.Center, g.Normal, g.RefX, g.Radius, g.A0 + g.Sweep * f0, g.Sweep * (f1 - f0), lo, hi))
                    Else
                        res.Add(CurveSeg.Line(g.PointAt(f0), g.PointAt(f1), lo, hi))
                    End If
                Next
            Next
            Return res
        End Function
        ''' The curve from parameter a to b as a new curve of a fitting type; each curve type gives its own.
        Friend Overridable Function SubCurve(a As Double, b As Double) As Curve
            Throw New Teigha.Runtime.Exception(ErrorStatus.NotApplicable, "eNotApplicable")
        End Function

        Public Function GetSplitCurves(parameters As DoubleCollection) As DBObjectCollection
            Dim res As New DBObjectCollection
            Dim ps = parameters.Where(Function(p) p >= StartParam - Tol AndAlso p <= EndParam + Tol).Distinct().OrderBy(Function(p) p).ToList()
            If Closed Then
                If ps.Count = 0 Then Return res
                For i = 0 To ps.Count - 1
                    Dim a = ps(i), b = ps((i + 1) Mod ps.Count)
                    res.Add(SubCurve(a, If(ps.Count = 1, a - 0.000000000001, b)))
                Next
            Else
                ps = ps.Where(Function(p) p > StartParam + Tol AndAlso p < EndParam - Tol).ToList()
                ps.Insert(0, StartParam) : ps.Add(EndParam)
                For i = 0 To ps.Count - 2
                    If ps(i + 1) - ps(i) > Tol Then res.Add(SubCurve(ps(i), ps(i + 1)))
                Next
            End If
            For Each o As Entity In res
                o.SetPropertiesFrom(Me)
            Next
            Return res
        End Function
        Public Function GetSplitCurves(points As Point3dCollection) As DBObjectCollection
            Dim ps As New DoubleCollection
            For Each p In points
                ps.Add(GetParameterAtPoint(GetClosestPointTo(p, False)))
            Next
            Return GetSplitCurves(ps)
        End Function

        ''' Offset curves: a positive distance goes to the right of the curve's direction (about its normal), so circles
        ''' and arcs grow; each curve type gives its own.
        Public Overridable Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            Throw New Teigha.Runtime.Exception(ErrorStatus.NotApplicable, "eNotApplicable")
        End Function
        ' Offset through sampled points, as a spline (for ellipses and splines).
        Friend Function SampledOffset(d As Double, n As Vector3d) As DBObjectCollection
            Dim pts As New Point3dCollection
            Dim cnt = 64
            For k = 0 To cnt
                Dim par = StartParam + (EndParam - StartParam) * k / cnt
                Dim tg = GetFirstDerivative(par)
                pts.Add(GetPointAtParameter(par) + tg.CrossProduct(n).GetNormal() * d)
            Next
            Dim sp As New Spline(pts, 4, 0)
            sp.SetPropertiesFrom(Me)
            Return New DBObjectCollection From {sp}
        End Function

        Public Overridable Sub ReverseCurve()
            Throw New Teigha.Runtime.Exception(ErrorStatus.NotApplicable, "eNotApplicable")
        End Sub

        ''' The curve projected onto a plane along a direction: a 3D polyline through its projected points (arcs sampled);
        ''' curve types that keep their kind give their own.
        Public Overridable Function GetProjectedCurve(planeToProjectOn As Plane, projectionDirection As Vector3d) As Curve
            Dim pts As New Point3dCollection
            For Each g In NonEmptySegs()
                Dim cnt = If(g.IsArc, Math.Max(2, CInt(Math.Ceiling(Math.Abs(g.Sweep) / TwoPi * 64))), 1)
                For k = If(pts.Count = 0, 0, 1) To cnt
                    pts.Add(ProjectOn(g.PointAt(k / cnt), planeToProjectOn, projectionDirection))
                Next
            Next
            Dim pl As New Polyline3d(Poly3dType.SimplePoly, pts, False)
            pl.SetPropertiesFrom(Me)
            Return pl
        End Function
        Public Function GetOrthoProjectedCurve(planeToProjectOn As Plane) As Curve
            Return GetProjectedCurve(planeToProjectOn, planeToProjectOn.Normal)
        End Function
    End Class

    ' ---------------------------------------------------------------- line

    Partial Public Class Line
        Inherits Curve
        Friend m_StartPoint, m_EndPoint As Point3d
        Friend m_Normal As Vector3d = Vector3d.ZAxis
        Friend m_Thickness As Double

        Public Sub New()
        End Sub
        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
            m_StartPoint = pointer1 : m_EndPoint = pointer2
        End Sub
        Friend Overrides Function Segs() As List(Of CurveSeg)
            Return New List(Of CurveSeg) From {CurveSeg.Line(m_StartPoint, m_EndPoint, 0, m_StartPoint.DistanceTo(m_EndPoint))}
        End Function
        Friend Overrides Sub MoveEnd(atEnd As Boolean, p As Point3d)
            If atEnd Then m_EndPoint = p Else m_StartPoint = p
        End Sub
        Public ReadOnly Property Length As Double
            Get
                Return m_StartPoint.DistanceTo(m_EndPoint)
            End Get
        End Property
        Public ReadOnly Property Delta As Vector3d
            Get
                Return m_StartPoint.GetVectorTo(m_EndPoint)
            End Get
        End Property
        ''' Angle of the line in the XY plane of its normal, from the X axis.
        Public ReadOnly Property Angle As Double
            Get
                Return OcsAngle(Delta, m_Normal)
            End Get
        End Property
        Public Property Normal As Vector3d
            Get
                Return m_Normal
            End Get
            Set(value As Vector3d)
                m_Normal = value.GetNormal()
            End Set
        End Property
        Public Property Thickness As Double
            Get
                Return m_Thickness
            End Get
            Set(value As Double)
                m_Thickness = value
            End Set
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            m_StartPoint = m_StartPoint.TransformBy(transform)
            m_EndPoint = m_EndPoint.TransformBy(transform)
            m_Normal = m_Normal.TransformBy(transform).GetNormal()
        End Sub
        Friend Overrides Function SubCurve(a As Double, b As Double) As Curve
            Return New Line(GetPointAtParameter(a), GetPointAtParameter(b)) With {.m_Normal = m_Normal}
        End Function
        Public Overrides Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            Dim side = Delta.CrossProduct(m_Normal).GetNormal() * offsetDist
            Dim ln As New Line(m_StartPoint + side, m_EndPoint + side)
            ln.SetPropertiesFrom(Me)
            ln.m_Normal = m_Normal
            Return New DBObjectCollection From {ln}
        End Function
        Public Overrides Sub ReverseCurve()
            Dim p = m_StartPoint
            m_StartPoint = m_EndPoint : m_EndPoint = p
        End Sub
        Public Overrides Function GetProjectedCurve(planeToProjectOn As Plane, projectionDirection As Vector3d) As Curve
            Dim ln As New Line(ProjectOn(m_StartPoint, planeToProjectOn, projectionDirection), ProjectOn(m_EndPoint, planeToProjectOn, projectionDirection))
            ln.SetPropertiesFrom(Me)
            Return ln
        End Function
    End Class

    ' ---------------------------------------------------------------- circle and arc

    Partial Public Class Circle
        Inherits Curve
        Friend m_Center As Point3d
        Friend m_Radius As Double
        Friend m_Normal As Vector3d = Vector3d.ZAxis
        Friend m_Thickness As Double

        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double)
            m_Center = center : m_Radius = radius
            m_Normal = If(normal.Length = 0, Vector3d.ZAxis, normal.GetNormal())
        End Sub
        Friend Overrides Function Segs() As List(Of CurveSeg)
            Return New List(Of CurveSeg) From {CurveSeg.Arc(m_Center, m_Normal, OcsX(m_Normal), m_Radius, 0, TwoPi, 0, TwoPi)}
        End Function
        Public Property Center As Point3d
            Get
                Return m_Center
            End Get
            Set(value As Point3d)
                m_Center = value
            End Set
        End Property
        Public Property Radius As Double
            Get
                Return m_Radius
            End Get
            Set(value As Double)
                m_Radius = value
            End Set
        End Property
        Public Property Diameter As Double
            Get
                Return 2 * m_Radius
            End Get
            Set(value As Double)
                m_Radius = value / 2
            End Set
        End Property
        Public Property Circumference As Double
            Get
                Return TwoPi * m_Radius
            End Get
            Set(value As Double)
                m_Radius = value / TwoPi
            End Set
        End Property
        Public Property Normal As Vector3d
            Get
                Return m_Normal
            End Get
            Set(value As Vector3d)
                m_Normal = value.GetNormal()
            End Set
        End Property
        Public Property Thickness As Double
            Get
                Return m_Thickness
            End Get
            Set(value As Double)
                m_Thickness = value
            End Set
        End Property
        Friend Overrides Function IsClosedCore() As Boolean
            Return True
        End Function
        Public Overrides ReadOnly Property IsPeriodic As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property Area As Double
            Get
                Return Math.PI * m_Radius * m_Radius
            End Get
        End Property
        ''' <summary>
        ''' The new radius comes only from the transformed point one radius along the OCS X axis, so
        ''' a non-uniform scale still yields a circle, sized by that one direction. The host's
        ''' circle throws on a non-uniform scale instead.
        ''' </summary>
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim onIt = m_Center + OcsX(m_Normal) * m_Radius
            m_Center = m_Center.TransformBy(transform)
            m_Radius = m_Center.DistanceTo(onIt.TransformBy(transform))
            m_Normal = m_Normal.TransformBy(transform).GetNormal()
        End Sub
        Friend Overrides Function SubCurve(a As Double, b As Double) As Curve
            Return New Arc(m_Center, m_Normal, m_Radius, a, b)
        End Function
        Public Overrides Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            Dim res As New DBObjectCollection
            If m_Radius + offsetDist <= Tol Then Return res
            Dim c As New Circle(m_Center, m_Normal, m_Radius + offsetDist)
            c.SetPropertiesFrom(Me)
            res.Add(c)
            Return res
        End Function
    End Class

    Partial Public Class Arc
        Inherits Curve
        Friend m_Center As Point3d
        Friend m_Radius, m_StartAngle, m_EndAngle, m_Thickness As Double
        Friend m_Normal As Vector3d = Vector3d.ZAxis

        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, radius As Double, startAngle As Double, endAngle As Double)
            Me.New(center, Vector3d.ZAxis, radius, startAngle, endAngle)
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double, startAngle As Double, endAngle As Double)
            m_Center = center : m_Radius = radius
            m_Normal = If(normal.Length = 0, Vector3d.ZAxis, normal.GetNormal())
            m_StartAngle = Norm(startAngle) : m_EndAngle = Norm(endAngle)
        End Sub
        ' Sweep from start to end angle, counterclockwise about the normal, in (0, 2pi].
        Private ReadOnly Property Span As Double
            Get
                Dim s = Norm(m_EndAngle - m_StartAngle)
                Return If(s <= 0.000000000001, TwoPi, s)
            End Get
        End Property
        Friend Overrides Function Segs() As List(Of CurveSeg)
            Return New List(Of CurveSeg) From {CurveSeg.Arc(m_Center, m_Normal, OcsX(m_Normal), m_Radius, m_StartAngle, Span, m_StartAngle, m_StartAngle + Span)}
        End Function
        Public Property Center As Point3d
            Get
                Return m_Center
            End Get
            Set(value As Point3d)
                m_Center = value
            End Set
        End Property
        Public Property Radius As Double
            Get
                Return m_Radius
            End Get
            Set(value As Double)
                m_Radius = value
            End Set
        End Property
        Public Property StartAngle As Double
            Get
                Return m_StartAngle
            End Get
            Set(value As Double)
                m_StartAngle = Norm(value)
            End Set
        End Property
        Public Property EndAngle As Double
            Get
                Return m_EndAngle
            End Get
            Set(value As Double)
                m_EndAngle = Norm(value)
            End Set
        End Property
        ''' Moving an end turns its angle to the point's direction from the centre (the radius stays).
        Friend Overrides Sub MoveEnd(atEnd As Boolean, p As Point3d)
            Dim a = OcsAngle(m_Center.GetVectorTo(p), m_Normal)
            If atEnd Then m_EndAngle = a Else m_StartAngle = a
        End Sub
        Public ReadOnly Property TotalAngle As Double
            Get
                Return Span
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Span * m_Radius
            End Get
        End Property
        Public Property Normal As Vector3d
            Get
                Return m_Normal
            End Get
            Set(value As Vector3d)
                m_Normal = value.GetNormal()
            End Set
        End Property
        Public Property Thickness As Double
            Get
                Return m_Thickness
            End Get
            Set(value As Double)
                m_Thickness = value
            End Set
        End Property
        ''' <summary>
        ''' As with Circle, a non-uniform scale is not rejected here: the radius is taken from the
        ''' transformed start point alone. The host's arc throws for such a transform.
        ''' </summary>
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim p0 = StartPoint.TransformBy(transform), p1 = EndPoint.TransformBy(transform)
            If Mirrors(transform) Then
                Dim t = p0 : p0 = p1 : p1 = t
            End If
            m_Center = m_Center.TransformBy(transform)
            m_Normal = m_Normal.TransformBy(transform).GetNormal()
            m_Radius = m_Center.DistanceTo(p0)
            m_StartAngle = OcsAngle(m_Center.GetVectorTo(p0), m_Normal)
            m_EndAngle = OcsAngle(m_Center.GetVectorTo(p1), m_Normal)
        End Sub
        Friend Overrides Function SubCurve(a As Double, b As Double) As Curve
            Return New Arc(m_Center, m_Normal, m_Radius, a, b)
        End Function
        Public Overrides Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            Dim res As New DBObjectCollection
            If m_Radius + offsetDist <= Tol Then Return res
            Dim c As New Arc(m_Center, m_Normal, m_Radius + offsetDist, m_StartAngle, m_EndAngle)
            c.SetPropertiesFrom(Me)
            res.Add(c)
            Return res
        End Function
        ''' An arc always turns counterclockwise about its normal: reversed, it turns the other way about the opposite normal.
        Public Overrides Sub ReverseCurve()
            Dim p0 = StartPoint, p1 = EndPoint
            m_Normal = m_Normal.Negate()
            m_StartAngle = OcsAngle(m_Center.GetVectorTo(p1), m_Normal)
            m_EndAngle = OcsAngle(m_Center.GetVectorTo(p0), m_Normal)
        End Sub
    End Class

    ' ---------------------------------------------------------------- ellipse

    ''' Point at parameter t: Center + MajorAxis cos t + MinorAxis sin t, MinorAxis = Normal x MajorAxis * RadiusRatio.
    Partial Public Class Ellipse
        Inherits Curve
        Friend m_Center As Point3d
        Friend m_Normal As Vector3d = Vector3d.ZAxis
        Friend m_MajorAxis As Vector3d = Vector3d.XAxis
        Friend m_RadiusRatio As Double = 1
        Friend m_StartParam As Double
        Friend m_EndParam As Double = TwoPi

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Neither this constructor nor the RadiusRatio setter checks its input. The host throws
        ''' when the radius ratio is outside (0, 1] or when the major axis is not perpendicular to
        ''' the normal.
        ''' </summary>
        Public Sub New(center As Point3d, unitNormal As Vector3d, majorAxis As Vector3d, radiusRatio As Double, startAngle As Double, endAngle As Double)
            m_Center = center : m_Normal = unitNormal.GetNormal() : m_MajorAxis = majorAxis : m_RadiusRatio = radiusRatio
            m_StartParam = ParamOfAngle(startAngle)
            m_EndParam = ParamOfAngle(endAngle)
            If m_EndParam <= m_StartParam + 0.000000000001 Then m_EndParam += TwoPi
        End Sub
        Private Function ParamOfAngle(a As Double) As Double
            Return Norm(Math.Atan2(Math.Sin(a), m_RadiusRatio * Math.Cos(a)))
        End Function
        Private Function AngleOfParam(t As Double) As Double
            Return Norm(Math.Atan2(m_RadiusRatio * Math.Sin(t), Math.Cos(t)))
        End Function
        Public ReadOnly Property MinorAxis As Vector3d
            Get
                Return m_Normal.CrossProduct(m_MajorAxis) * m_RadiusRatio
            End Get
        End Property
        ''' <summary>
        ''' The ellipse is measured along straight chords: at least 16, and 720 per full turn.
        ''' Distances, closest points, derivatives and intersections therefore follow the chords,
        ''' while GetPointAtParameter alone is exact. For a full ellipse with both radii 1, a chord
        ''' spans pi/360 of parameter. Its middle then lies about 1 - cos(pi/720) ≈ 9.5e-6 inside
        ''' the true curve, which is more than Tol (1e-6). So GetParameterAtPoint throws for true
        ''' ellipse points near chord middles, where the host returns their parameter.
        ''' </summary>
        Friend Overrides Function Segs() As List(Of CurveSeg)
            Dim res As New List(Of CurveSeg)
            Dim n = Math.Max(16, CInt(Math.Ceiling((m_EndParam - m_StartParam) / TwoPi * 720)))
            For k = 0 To n - 1
                Dim t0 = m_StartParam + (m_EndParam - m_StartParam) * k / n, t1 = m_StartParam + (m_EndParam - m_StartParam) * (k + 1) / n
                res.Add(CurveSeg.Line(GetPointAtParameter(t0), GetPointAtParameter(t1), t0, t1))
            Next
            Return res
        End Function
        Public Overrides Function GetPointAtParameter(value As Double) As Point3d
            Return m_Center + m_MajorAxis * Math.Cos(value) + MinorAxis * Math.Sin(value)
        End Function
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Dim pts As New List(Of Point3d) From {GetPointAtParameter(m_StartParam), GetPointAtParameter(m_EndParam)}
            For Each ax In {Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis}
                Dim t = Math.Atan2(MinorAxis.DotProduct(ax), m_MajorAxis.DotProduct(ax))
                For Each c In {t, t + Math.PI}
                    Dim d = Norm(c - m_StartParam)
                    If d <= m_EndParam - m_StartParam Then pts.Add(GetPointAtParameter(m_StartParam + d))
                Next
            Next
            Return pts
        End Function
        Public Property Center As Point3d
            Get
                Return m_Center
            End Get
            Set(value As Point3d)
                m_Center = value
            End Set
        End Property
        Public ReadOnly Property Normal As Vector3d
            Get
                Return m_Normal
            End Get
        End Property
        Public ReadOnly Property MajorAxis As Vector3d
            Get
                Return m_MajorAxis
            End Get
        End Property
        Public ReadOnly Property MajorRadius As Double
            Get
                Return m_MajorAxis.Length
            End Get
        End Property
        Public ReadOnly Property MinorRadius As Double
            Get
                Return m_MajorAxis.Length * m_RadiusRatio
            End Get
        End Property
        Public Property RadiusRatio As Double
            Get
                Return m_RadiusRatio
            End Get
            Set(value As Double)
                m_RadiusRatio = value
            End Set
        End Property
        Public Property StartAngle As Double
            Get
                Return AngleOfParam(m_StartParam)
            End Get
            Set(value As Double)
                m_StartParam = ParamOfAngle(value)
            End Set
        End Property
        Public Property EndAngle As Double
            Get
                Return AngleOfParam(m_EndParam)
            End Get
            Set(value As Double)
                m_EndParam = ParamOfAngle(value)
                If m_EndParam <= m_StartParam Then m_EndParam += TwoPi
            End Set
        End Property
        Public Overrides ReadOnly Property StartParam As Double
            Get
                Return m_StartParam
            End Get
        End Property
        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return m_EndParam
            End Get
        End Property
        Friend Overrides Function IsClosedCore() As Boolean
            Return m_EndParam - m_StartParam >= TwoPi - 0.000000001
        End Function
        Public Overrides ReadOnly Property IsPeriodic As Boolean
            Get
                Return Closed
            End Get
        End Property
        Public Overrides ReadOnly Property Area As Double
            Get
                If Closed Then Return Math.PI * MajorRadius * MinorRadius
                Return MyBase.Area
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim minor = MinorAxis.TransformBy(transform)
            m_Center = m_Center.TransformBy(transform)
            m_MajorAxis = m_MajorAxis.TransformBy(transform)
            m_Normal = m_Normal.TransformBy(transform).GetNormal()
            If Mirrors(transform) Then
                ' the minor axis now points the other way round the normal: parameters run backwards
                Dim s = m_StartParam
                m_StartParam = Norm(-m_EndParam) : m_EndParam = m_StartParam + (m_EndParam - s)
            End If
            m_RadiusRatio = minor.Length / m_MajorAxis.Length
        End Sub
        Friend Overrides Function SubCurve(a As Double, b As Double) As Curve
            Dim e = DirectCast(Clone(), Ellipse)
            e.m_StartParam = a : e.m_EndParam = If(b > a, b, b + TwoPi)
            Return e
        End Function
        Public Overrides Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            Return SampledOffset(offsetDist, m_Normal)
        End Function
    End Class

    ' ---------------------------------------------------------------- spline

    ''' A spline keeps its fit points and control points; it is measured along the polygon of its fit points (of its
    ''' control points when it has none), sampled finer where it has control points only.
    Partial Public Class Spline
        Inherits Curve
        Friend m_FitPoints As New List(Of Point3d)
        Friend m_ControlPoints As New List(Of Point3d)
        Friend m_Knots As New List(Of Double)
        Friend m_Weights As New List(Of Double)
        Friend m_Degree As Integer = 3
        Friend m_Closed, m_Periodic, m_Rational As Boolean

        Public Sub New()
        End Sub
        Public Sub New(points As Point3dCollection, order As Integer, fitTolerance As Double)
            m_FitPoints.AddRange(points)
            m_Degree = Math.Max(1, order - 1)
        End Sub
        ' A periodic spline through the fit points is closed: it runs on from the last point back to the first.
        Public Sub New(fitPoints As Point3dCollection, periodic As Boolean, knotParam As KnotParameterizationEnum, degree As Integer, fitTolerance As Double)
            m_FitPoints.AddRange(fitPoints)
            m_Degree = degree : m_Closed = periodic : m_Periodic = periodic
        End Sub
        Public Sub New(degree As Integer, rational As Boolean, closed As Boolean, periodic As Boolean, controlPoints As Point3dCollection,
                       knots As DoubleCollection, weights As DoubleCollection, controlPointTolerance As Double, knotTolerance As Double)
            m_Degree = degree : m_Rational = rational : m_Closed = closed : m_Periodic = periodic
            m_ControlPoints.AddRange(controlPoints)
            m_Knots.AddRange(knots)
            If weights IsNot Nothing Then m_Weights.AddRange(weights)
        End Sub
        ' Point of the B-spline at knot value u (de Boor), for splines given by control points and knots.
        Private Function DeBoor(u As Double) As Point3d
            Dim p = m_Degree, n = m_ControlPoints.Count
            Dim k = p
            While k < n - 1 AndAlso u >= m_Knots(k + 1)
                k += 1
            End While
            Dim d(p) As Point3d, w(p) As Double
            For j = 0 To p
                Dim wt = If(m_Weights.Count = n, m_Weights(j + k - p), 1.0)
                d(j) = m_ControlPoints(j + k - p) * wt : w(j) = wt
            Next
            For r = 1 To p
                For j = p To r Step -1
                    Dim den = m_Knots(j + 1 + k - r) - m_Knots(j + k - p)
                    Dim a = If(den = 0, 0, (u - m_Knots(j + k - p)) / den)
                    d(j) = New Point3d(d(j - 1).X * (1 - a) + d(j).X * a, d(j - 1).Y * (1 - a) + d(j).Y * a, d(j - 1).Z * (1 - a) + d(j).Z * a)
                    w(j) = w(j - 1) * (1 - a) + w(j) * a
                Next
            Next
            Return d(p) * (1 / w(p))
        End Function
        ' The points the spline is measured along.
        Private Function Polygon() As List(Of Point3d)
            If m_FitPoints.Count > 0 OrElse m_ControlPoints.Count <= m_Degree OrElse m_Knots.Count <> m_ControlPoints.Count + m_Degree + 1 Then
                Dim pts = New List(Of Point3d)(If(m_FitPoints.Count > 0, m_FitPoints, m_ControlPoints))
                If m_Closed AndAlso pts.Count > 1 AndAlso Not pts(0).IsEqualTo(pts(pts.Count - 1)) Then pts.Add(pts(0))
                Return pts
            End If
            Dim u0 = m_Knots(m_Degree), u1 = m_Knots(m_ControlPoints.Count)
            Dim cnt = 32 * (m_ControlPoints.Count - m_Degree)
            Return Enumerable.Range(0, cnt + 1).Select(Function(k) DeBoor(u0 + (u1 - u0) * k / cnt)).ToList()
        End Function
        ''' <summary>
        ''' The parameters here are the indices of the polygon points, running from 0 to count - 1,
        ''' not the knot values the host uses. A fit-point spline is also measured along the
        ''' straight polyline through its fit points (the constructor's fitTolerance is ignored),
        ''' whereas the host's spline is a smooth curve. Lengths, closest points and split results
        ''' therefore differ from the host's.
        ''' </summary>
        Friend Overrides Function Segs() As List(Of CurveSeg)
            Dim pts = Polygon()
            Dim res As New List(Of CurveSeg)
            For i = 0 To pts.Count - 2
                res.Add(CurveSeg.Line(pts(i), pts(i + 1), i, i + 1))
            Next
            Return res
        End Function
        Public ReadOnly Property NumFitPoints As Integer
            Get
                Return m_FitPoints.Count
            End Get
        End Property
        ''' <summary>
        ''' A spline built from fit points holds no control points or knots here, so this is 0 and
        ''' NurbsData returns empty collections. The host computes control points and knots for such
        ''' a spline.
        ''' </summary>
        Public ReadOnly Property NumControlPoints As Integer
            Get
                Return m_ControlPoints.Count
            End Get
        End Property
        Public Function GetFitPointAt(index As Integer) As Point3d
            Return m_FitPoints(index)
        End Function
        Public Sub SetFitPointAt(index As Integer, point As Point3d)
            m_FitPoints(index) = point
        End Sub
        Public Function GetControlPointAt(index As Integer) As Point3d
            Return m_ControlPoints(index)
        End Function
        Public Sub SetControlPointAt(index As Integer, point As Point3d)
            m_ControlPoints(index) = point
        End Sub
        Public ReadOnly Property HasFitData As Boolean
            Get
                Return m_FitPoints.Count > 0
            End Get
        End Property
        Public ReadOnly Property IsRational As Boolean
            Get
                Return m_Rational
            End Get
        End Property
        Public ReadOnly Property Degree As Integer
            Get
                Return m_Degree
            End Get
        End Property
        Public Overrides ReadOnly Property IsPeriodic As Boolean
            Get
                Return m_Periodic
            End Get
        End Property
        Friend Overrides Function IsClosedCore() As Boolean
            Return m_Closed OrElse MyBase.IsClosedCore()
        End Function
        Public Overrides ReadOnly Property IsPlanar As Boolean
            Get
                Return IsFlat(Polygon())
            End Get
        End Property
        Public ReadOnly Property NurbsData As NurbsData
            Get
                Return New NurbsData(m_Degree, m_Rational, m_Closed, m_Periodic, New Point3dCollection(m_ControlPoints.ToArray()),
                                     New DoubleCollection(m_Knots.ToArray()), New DoubleCollection(m_Weights.ToArray()), 0, 0)
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            m_FitPoints = m_FitPoints.Select(Function(p) p.TransformBy(transform)).ToList()
            m_ControlPoints = m_ControlPoints.Select(Function(p) p.TransformBy(transform)).ToList()
        End Sub
        Friend Overrides Function SubCurve(a As Double, b As Double) As Curve
            Dim pts As New Point3dCollection
            Dim s = SegsBetween(a, b)
            pts.Add(s(0).P0)
            For Each g In s
                pts.Add(g.P1)
            Next
            Return New Spline(pts, m_Degree + 1, 0)
        End Function
        Public Overrides Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            Return SampledOffset(offsetDist, PlaneNormal(Polygon()))
        End Function
        Public Overrides Function GetProjectedCurve(planeToProjectOn As Plane, projectionDirection As Vector3d) As Curve
            Dim sp = DirectCast(Clone(), Spline)
            sp.m_FitPoints = m_FitPoints.Select(Function(p) ProjectOn(p, planeToProjectOn, projectionDirection)).ToList()
            sp.m_ControlPoints = m_ControlPoints.Select(Function(p) ProjectOn(p, planeToProjectOn, projectionDirection)).ToList()
            Return sp
        End Function
    End Class

    Partial Public Class NurbsData
        Private ReadOnly mDegree As Integer
        Private ReadOnly mRational, mClosed, mPeriodic As Boolean
        Private ReadOnly mPoints As Point3dCollection
        Private ReadOnly mKnots, mWeights As DoubleCollection
        Public Sub New(degree As Integer, rational As Boolean, closed As Boolean, periodic As Boolean, controlPoints As Point3dCollection,
                       knots As DoubleCollection, weights As DoubleCollection, controlPointTolerance As Double, knotTolerance As Double)
            mDegree = degree : mRational = rational : mClosed = closed : mPeriodic = periodic
            mPoints = controlPoints : mKnots = knots : mWeights = weights
        End Sub
        Public ReadOnly Property Degree As Integer
            Get
                Return mDegree
            End Get
        End Property
        Public Function GetControlPoints() As Point3dCollection
            Return mPoints
        End Function
        Public Function GetKnots() As DoubleCollection
            Return mKnots
        End Function
        Public Function GetWeights() As DoubleCollection
            Return mWeights
        End Function
    End Class

    ' ---------------------------------------------------------------- xline and ray

    ''' A line through BasePoint along UnitDir, without end both ways.
    Partial Public Class Xline
        Inherits Curve
        Friend m_BasePoint As Point3d
        Friend m_UnitDir As Vector3d = Vector3d.XAxis
        Public Sub New()
        End Sub
        Friend Overrides Function Segs() As List(Of CurveSeg)
            Dim s = CurveSeg.Line(m_BasePoint, m_BasePoint + m_UnitDir, 0, 1)
            s.ExtStart = True : s.ExtEnd = True
            Return New List(Of CurveSeg) From {s}
        End Function
        Public Property BasePoint As Point3d
            Get
                Return m_BasePoint
            End Get
            Set(value As Point3d)
                m_BasePoint = value
            End Set
        End Property
        Public Property SecondPoint As Point3d
            Get
                Return m_BasePoint + m_UnitDir
            End Get
            Set(value As Point3d)
                m_UnitDir = m_BasePoint.GetVectorTo(value).GetNormal()
            End Set
        End Property
        Public Property UnitDir As Vector3d
            Get
                Return m_UnitDir
            End Get
            Set(value As Vector3d)
                m_UnitDir = value.GetNormal()
            End Set
        End Property
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Return New Point3d() {}
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim second = SecondPoint.TransformBy(transform)
            m_BasePoint = m_BasePoint.TransformBy(transform)
            m_UnitDir = m_BasePoint.GetVectorTo(second).GetNormal()
        End Sub
    End Class

    ''' A line from BasePoint along UnitDir, without end.
    Partial Public Class Ray
        Inherits Curve
        Friend m_BasePoint As Point3d
        Friend m_UnitDir As Vector3d = Vector3d.XAxis
        Public Sub New()
        End Sub
        Friend Overrides Function Segs() As List(Of CurveSeg)
            Dim s = CurveSeg.Line(m_BasePoint, m_BasePoint + m_UnitDir, 0, 1)
            s.ExtEnd = True
            Return New List(Of CurveSeg) From {s}
        End Function
        Public Property BasePoint As Point3d
            Get
                Return m_BasePoint
            End Get
            Set(value As Point3d)
                m_BasePoint = value
            End Set
        End Property
        Public Property SecondPoint As Point3d
            Get
                Return m_BasePoint + m_UnitDir
            End Get
            Set(value As Point3d)
                m_UnitDir = m_BasePoint.GetVectorTo(value).GetNormal()
            End Set
        End Property
        Public Property UnitDir As Vector3d
            Get
                Return m_UnitDir
            End Get
            Set(value As Vector3d)
                m_UnitDir = value.GetNormal()
            End Set
        End Property
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Return New Point3d() {m_BasePoint}
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim second = SecondPoint.TransformBy(transform)
            m_BasePoint = m_BasePoint.TransformBy(transform)
            m_UnitDir = m_BasePoint.GetVectorTo(second).GetNormal()
        End Sub
    End Class

    ' ---------------------------------------------------------------- point, face, solid

    Partial Public Class DBPoint
        Inherits Entity
        Friend m_Position As Point3d
        Friend m_Normal As Vector3d = Vector3d.ZAxis
        Friend m_Thickness As Double
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d)
            m_Position = position
        End Sub
        Public Property Position As Point3d
            Get
                Return m_Position
            End Get
            Set(value As Point3d)
                m_Position = value
            End Set
        End Property
        Public Property Normal As Vector3d
            Get
                Return m_Normal
            End Get
            Set(value As Vector3d)
                m_Normal = value.GetNormal()
            End Set
        End Property
        Public Property Thickness As Double
            Get
                Return m_Thickness
            End Get
            Set(value As Double)
                m_Thickness = value
            End Set
        End Property
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Return New Point3d() {m_Position}
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            m_Position = m_Position.TransformBy(transform)
            m_Normal = m_Normal.TransformBy(transform).GetNormal()
        End Sub
    End Class

    ''' 3D face: four corners (the fourth equals the third for a triangle).
    Partial Public Class Face
        Inherits Entity
        Friend m_Vertices As New List(Of Point3d) From {Point3d.Origin, Point3d.Origin, Point3d.Origin, Point3d.Origin}
        Friend m_EdgeVisible As New List(Of Boolean) From {True, True, True, True}
        Public Sub New()
        End Sub
        Public Sub New(pt0 As Point3d, pt1 As Point3d, pt2 As Point3d, pt3 As Point3d, edge1Visibility As Boolean, edge2Visibility As Boolean, edge3Visibility As Boolean, edge4Visibility As Boolean)
            m_Vertices = New List(Of Point3d) From {pt0, pt1, pt2, pt3}
            m_EdgeVisible = New List(Of Boolean) From {edge1Visibility, edge2Visibility, edge3Visibility, edge4Visibility}
        End Sub
        Public Sub New(pt0 As Point3d, pt1 As Point3d, pt2 As Point3d, edge1Visibility As Boolean, edge2Visibility As Boolean, edge3Visibility As Boolean, edge4Visibility As Boolean)
            Me.New(pt0, pt1, pt2, pt2, edge1Visibility, edge2Visibility, edge3Visibility, edge4Visibility)
        End Sub
        Public Function GetVertexAt(vertexIndex As Short) As Point3d
            Return m_Vertices(vertexIndex)
        End Function
        Public Sub SetVertexAt(vertexIndex As Short, point As Point3d)
            m_Vertices(vertexIndex) = point
        End Sub
        Public Function IsEdgeVisibleAt(index As Short) As Boolean
            Return m_EdgeVisible(index)
        End Function
        Public Sub MakeEdgeVisibleAt(index As Short)
            m_EdgeVisible(index) = True
        End Sub
        Public Sub MakeEdgeInvisibleAt(index As Short)
            m_EdgeVisible(index) = False
        End Sub
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Return m_Vertices.ToList()
        End Function
        Friend Overrides Function IntersectSegs() As List(Of CurveSeg)
            Return Enumerable.Range(0, 4).Select(Function(i) CurveSeg.Line(m_Vertices(i), m_Vertices((i + 1) Mod 4), i, i + 1)).ToList()
        End Function
        Friend Overrides ReadOnly Property IsClosedOutline As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            m_Vertices = m_Vertices.Select(Function(p) p.TransformBy(transform)).ToList()
        End Sub
    End Class

    ''' 2D solid: four corners, filled as 0-1-3-2 (the fourth equals the third for a triangle).
    Partial Public Class Solid
        Inherits Entity
        Friend m_Points As New List(Of Point3d) From {Point3d.Origin, Point3d.Origin, Point3d.Origin, Point3d.Origin}
        Friend m_Normal As Vector3d = Vector3d.ZAxis
        Friend m_Thickness As Double
        Public Sub New()
        End Sub
        Public Sub New(pointer1 As Point3d, pointer2 As Point3d, pointer3 As Point3d)
            Me.New(pointer1, pointer2, pointer3, pointer3)
        End Sub
        Public Sub New(pointer1 As Point3d, pointer2 As Point3d, pointer3 As Point3d, pointer4 As Point3d)
            m_Points = New List(Of Point3d) From {pointer1, pointer2, pointer3, pointer4}
        End Sub
        Public Function GetPointAt(index As Short) As Point3d
            Return m_Points(index)
        End Function
        Public Sub SetPointAt(index As Short, value As Point3d)
            m_Points(index) = value
        End Sub
        Public Property Normal As Vector3d
            Get
                Return m_Normal
            End Get
            Set(value As Vector3d)
                m_Normal = value.GetNormal()
            End Set
        End Property
        Public Property Thickness As Double
            Get
                Return m_Thickness
            End Get
            Set(value As Double)
                m_Thickness = value
            End Set
        End Property
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Return m_Points.ToList()
        End Function
        Friend Overrides Function IntersectSegs() As List(Of CurveSeg)
            Dim o = {0, 1, 3, 2}
            Return Enumerable.Range(0, 4).Select(Function(i) CurveSeg.Line(m_Points(o(i)), m_Points(o((i + 1) Mod 4)), i, i + 1)).ToList()
        End Function
        Friend Overrides ReadOnly Property IsClosedOutline As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            m_Points = m_Points.Select(Function(p) p.TransformBy(transform)).ToList()
            m_Normal = m_Normal.TransformBy(transform).GetNormal()
        End Sub
    End Class

    ''' Trace: four corners, like a 2D solid.
    Partial Public Class Trace
        Inherits Entity
        Friend m_Points As New List(Of Point3d) From {Point3d.Origin, Point3d.Origin, Point3d.Origin, Point3d.Origin}
        Public Function GetPointAt(index As Short) As Point3d
            Return m_Points(index)
        End Function
        Public Sub SetPointAt(index As Short, value As Point3d)
            m_Points(index) = value
        End Sub
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Return m_Points.ToList()
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            m_Points = m_Points.Select(Function(p) p.TransformBy(transform)).ToList()
        End Sub
    End Class

End Namespace

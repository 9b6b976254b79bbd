' Stand-in for the host's polyline entities (Teigha.DatabaseServices): the lightweight Polyline (2D vertices with bulges
' and widths in the plane of its normal), Polyline2d with Vertex2d and Polyline3d with PolylineVertex3d. Real math
' through the curve pieces of Teigha.Entities.Curves.vb.
Imports Teigha.Geometry
Imports Teigha.Runtime

Namespace Teigha.DatabaseServices

    Public Enum SegmentType
        Line = 0
        Arc = 1
        Coincident = 2
        Point = 3
        Empty = 4
    End Enum

    Public Enum Poly2dType
        SimplePoly = 0
        FitCurvePoly = 1
        QuadSplinePoly = 2
        CubicSplinePoly = 3
    End Enum

    Public Enum Poly3dType
        SimplePoly = 0
        QuadSplinePoly = 1
        CubicSplinePoly = 2
    End Enum

    ' ---------------------------------------------------------------- lightweight polyline

    ''' Vertices are 2D points in the plane of Normal at Elevation; segment i runs from vertex i to i+1 (the last one back to
    ''' vertex 0 when closed) with bulge i = tan(included angle / 4), positive counterclockwise; the parameter is the vertex index.
    Partial Public Class Polyline
        Inherits Curve
        Friend m_Points As New List(Of Point2d)
        Friend m_Bulges As New List(Of Double)
        Friend m_StartWidths As New List(Of Double)
        Friend m_EndWidths As New List(Of Double)
        Friend m_Closed, m_Plinegen As Boolean
        Friend m_Elevation, m_Thickness As Double
        Friend m_Normal As Vector3d = Vector3d.ZAxis

        Public Sub New()
        End Sub
        Public Sub New(vertices As Integer)
        End Sub

        Private ReadOnly Property SegCount As Integer
            Get
                Return If(m_Points.Count < 2, 0, If(m_Closed, m_Points.Count, m_Points.Count - 1))
            End Get
        End Property
        ' A drawing may give fewer bulges or widths than vertices: the missing ones are 0.
        Private Sub Pad()
            For Each l In {m_Bulges, m_StartWidths, m_EndWidths}
                While l.Count < m_Points.Count
                    l.Add(0)
                End While
            Next
        End Sub
        Friend Overrides Function Segs() As List(Of CurveSeg)
            Pad()
            Dim res As New List(Of CurveSeg)
            If m_Points.Count = 1 Then res.Add(CurveSeg.Line(GetPoint3dAt(0), GetPoint3dAt(0), 0, 0))
            For i = 0 To SegCount - 1
                res.Add(CurveSeg.Bulged(GetPoint3dAt(i), GetPoint3dAt((i + 1) Mod m_Points.Count), m_Bulges(i), m_Normal, i, i + 1))
            Next
            Return res
        End Function
        Friend Overrides Function IsClosedCore() As Boolean
            Return m_Closed
        End Function
        Friend Overrides Sub MoveEnd(atEnd As Boolean, p As Point3d)
            If m_Points.Count = 0 Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidInput")
            Dim o = ToOcs(p, m_Normal)
            m_Points(If(atEnd AndAlso Not m_Closed, m_Points.Count - 1, 0)) = New Point2d(o.X, o.Y)
        End Sub

        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return m_Points.Count
            End Get
        End Property
        Public Sub AddVertexAt(index As Integer, pt As Point2d, bulge As Double, startWidth As Double, endWidth As Double)
            Pad()
            m_Points.Insert(index, pt) : m_Bulges.Insert(index, bulge)
            m_StartWidths.Insert(index, startWidth) : m_EndWidths.Insert(index, endWidth)
        End Sub
        Public Sub RemoveVertexAt(index As Integer)
            Pad()
            m_Points.RemoveAt(index) : m_Bulges.RemoveAt(index)
            m_StartWidths.RemoveAt(index) : m_EndWidths.RemoveAt(index)
        End Sub
        Public Sub SetPointAt(index As Integer, pt As Point2d)
            m_Points(index) = pt
        End Sub
        Public Function GetPoint2dAt(index As Integer) As Point2d
            Return m_Points(index)
        End Function
        Public Function GetPoint3dAt(index As Integer) As Point3d
            Return ToWcs(m_Points(index).X, m_Points(index).Y, m_Elevation, m_Normal)
        End Function
        Public Function GetBulgeAt(index As Integer) As Double
            Pad()
            Return m_Bulges(index)
        End Function
        Public Sub SetBulgeAt(index As Integer, bulge As Double)
            Pad()
            m_Bulges(index) = bulge
        End Sub
        Public Function GetStartWidthAt(index As Integer) As Double
            Pad()
            Return m_StartWidths(index)
        End Function
        Public Function GetEndWidthAt(index As Integer) As Double
            Pad()
            Return m_EndWidths(index)
        End Function
        Public Sub SetStartWidthAt(index As Integer, startWidth As Double)
            Pad()
            m_StartWidths(index) = startWidth
        End Sub
        Public Sub SetEndWidthAt(index As Integer, endWidth As Double)
            Pad()
            m_EndWidths(index) = endWidth
        End Sub
        Public Shadows Property Closed As Boolean
            Get
                Return m_Closed
            End Get
            Set(value As Boolean)
                m_Closed = value
            End Set
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return TotalLength
            End Get
        End Property
        ''' The width shared by every segment end (0 when they differ); setting it sets every width.
        Public Property ConstantWidth As Double
            Get
                Pad()
                If m_StartWidths.Count = 0 Then Return 0
                Dim w = m_StartWidths(0)
                Return If(m_StartWidths.All(Function(x) x = w) AndAlso m_EndWidths.All(Function(x) x = w), w, 0)
            End Get
            Set(value As Double)
                Pad()
                For i = 0 To m_Points.Count - 1
                    m_StartWidths(i) = value : m_EndWidths(i) = value
                Next
            End Set
        End Property
        Public ReadOnly Property HasBulges As Boolean
            Get
                Return Enumerable.Range(0, SegCount).Any(Function(i) m_Bulges(i) <> 0)
            End Get
        End Property
        Public ReadOnly Property HasWidth As Boolean
            Get
                Return m_StartWidths.Any(Function(w) w <> 0) OrElse m_EndWidths.Any(Function(w) w <> 0)
            End Get
        End Property
        Public ReadOnly Property IsOnlyLines As Boolean
            Get
                Return Not HasBulges
            End Get
        End Property
        Public Property Plinegen As Boolean
            Get
                Return m_Plinegen
            End Get
            Set(value As Boolean)
                m_Plinegen = value
            End Set
        End Property
        Public Property Elevation As Double
            Get
                Return m_Elevation
            End Get
            Set(value As Double)
                m_Elevation = value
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

        Public Function GetSegmentType(index As Integer) As SegmentType
            If m_Points.Count = 1 AndAlso index = 0 Then Return SegmentType.Point
            If index < 0 OrElse index >= SegCount Then Return SegmentType.Empty
            If m_Points(index).IsEqualTo(m_Points((index + 1) Mod m_Points.Count)) Then Return SegmentType.Coincident
            Return If(m_Bulges(index) = 0, SegmentType.Line, SegmentType.Arc)
        End Function
        ' Middle point of arc segment i, in the polyline's plane: the chord's middle moved by the sagitta to the arc's side.
        Private Function ArcMid2d(index As Integer) As Point2d
            Dim a = m_Points(index), b = m_Points((index + 1) Mod m_Points.Count)
            Dim h = m_Bulges(index) / 2
            Return New Point2d((a.X + b.X) / 2 + h * (b.Y - a.Y), (a.Y + b.Y) / 2 - h * (b.X - a.X))
        End Function
        Private Sub CheckSegment(index As Integer, kind As SegmentType)
            If GetSegmentType(index) <> kind Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidInput")
        End Sub
        Public Function GetLineSegment2dAt(index As Integer) As LineSegment2d
            CheckSegment(index, SegmentType.Line)
            Return New LineSegment2d(m_Points(index), m_Points((index + 1) Mod m_Points.Count))
        End Function
        Public Function GetArcSegment2dAt(index As Integer) As CircularArc2d
            CheckSegment(index, SegmentType.Arc)
            Return New CircularArc2d(m_Points(index), ArcMid2d(index), m_Points((index + 1) Mod m_Points.Count))
        End Function
        Public Function GetLineSegmentAt(index As Integer) As LineSegment3d
            CheckSegment(index, SegmentType.Line)
            Return New LineSegment3d(GetPoint3dAt(index), GetPoint3dAt((index + 1) Mod m_Points.Count))
        End Function
        Public Function GetArcSegmentAt(index As Integer) As CircularArc3d
            CheckSegment(index, SegmentType.Arc)
            Dim m = ArcMid2d(index)
            Return New CircularArc3d(GetPoint3dAt(index), ToWcs(m.X, m.Y, m_Elevation, m_Normal), GetPoint3dAt((index + 1) Mod m_Points.Count))
        End Function

        Public Overrides Sub TransformBy(transform As Matrix3d)
            Pad()
            Dim pts = Enumerable.Range(0, m_Points.Count).Select(Function(i) GetPoint3dAt(i).TransformBy(transform)).ToList()
            Dim u = OcsX(m_Normal).TransformBy(transform), v = OcsY(m_Normal).TransformBy(transform)
            Dim n = m_Normal.TransformBy(transform).GetNormal()
            If u.CrossProduct(v).DotProduct(n) < 0 Then m_Bulges = m_Bulges.Select(Function(b) -b).ToList()
            Dim k = u.Length
            m_Normal = n
            If pts.Count > 0 Then m_Elevation = ToOcs(pts(0), n).Z
            m_Points = pts.Select(Function(p) ToOcs(p, n)).Select(Function(p) New Point2d(p.X, p.Y)).ToList()
            m_StartWidths = m_StartWidths.Select(Function(w) w * k).ToList()
            m_EndWidths = m_EndWidths.Select(Function(w) w * k).ToList()
            m_Thickness *= k
        End Sub

        ''' Each segment becomes a Line or an Arc (an arc always turns counterclockwise about the normal).
        Public Overrides Sub Explode(entitySet As DBObjectCollection)
            For Each g In Segs()
                Dim e As Entity
                If g.IsArc Then
                    Dim a0 = OcsAngle(g.Center.GetVectorTo(g.P0), m_Normal), a1 = OcsAngle(g.Center.GetVectorTo(g.P1), m_Normal)
                    e = If(g.Sweep > 0, New Arc(g.Center, m_Normal, g.Radius, a0, a1), New Arc(g.Center, m_Normal, g.Radius, a1, a0))
                Else
                    e = New Line(g.P0, g.P1) With {.m_Normal = m_Normal}
                End If
                e.SetPropertiesFrom(Me)
                entitySet.Add(e)
            Next
        End Sub

        ' A new polyline of this one's plane through the pieces.
        Friend Function FromSegs(s As List(Of CurveSeg), closed As Boolean) As Polyline
            Dim pl As New Polyline With {.m_Normal = m_Normal, .m_Elevation = m_Elevation, .m_Closed = closed, .m_Plinegen = m_Plinegen, .m_Thickness = m_Thickness}
            pl.SetPropertiesFrom(Me)
            Dim w = ConstantWidth
            For Each g In s
                Dim o = ToOcs(g.P0, m_Normal)
                pl.AddVertexAt(pl.m_Points.Count, New Point2d(o.X, o.Y), If(g.IsArc, g.Bulge * Math.Sign(g.Normal.DotProduct(m_Normal)), 0), w, w)
            Next
            If Not closed AndAlso s.Count > 0 Then
                Dim o = ToOcs(s(s.Count - 1).P1, m_Normal)
                pl.AddVertexAt(pl.m_Points.Count, New Point2d(o.X, o.Y), 0, w, w)
            End If
            Return pl
        End Function
        Friend Overrides Function SubCurve(a As Double, b As Double) As Curve
            Return FromSegs(SegsBetween(a, b), False)
        End Function

        ''' Each segment moves to its right (arcs turning counterclockwise grow); neighbours are cut or extended to meet,
        ''' or joined by a straight segment where they cannot meet.
        Public Overrides Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            Dim res As New DBObjectCollection
            Dim src = Segs().Where(Function(g) g.Length > Tol).ToList()
            Dim off As New List(Of CurveSeg), orig As New List(Of CurveSeg)
            For Each g In src
                Dim o = g.Offset(offsetDist, m_Normal)
                If Not o.IsArc OrElse o.Radius > Tol Then off.Add(o) : orig.Add(g)
            Next
            Dim n = off.Count
            If n = 0 Then Return res
            Dim starts = off.Select(Function(g) g.P0).ToList(), ends = off.Select(Function(g) g.P1).ToList()
            For k = 0 To If(m_Closed, n - 1, n - 2)
                Dim a = off(k), b = off((k + 1) Mod n)
                If a.P1.DistanceTo(b.P0) <= Tol Then Continue For
                Dim cands = Meet(a, True, True, b, True, True)
                If cands.Count = 0 Then Continue For
                Dim vtx = orig(k).P1
                Dim pick = cands.OrderBy(Function(p) p.DistanceTo(vtx)).First()
                ends(k) = pick : starts((k + 1) Mod n) = pick
            Next
            Dim pieces As New List(Of CurveSeg)
            For k = 0 To n - 1
                Dim g = off(k)
                If g.IsArc Then
                    Dim v0 = g.Center.GetVectorTo(starts(k)), v1 = g.Center.GetVectorTo(ends(k))
                    Dim ang = Math.Atan2(v0.CrossProduct(v1).DotProduct(g.Normal), v0.DotProduct(v1))
                    If g.Sweep > 0 AndAlso ang < 0 Then ang += TwoPi
                    If g.Sweep < 0 AndAlso ang > 0 Then ang -= TwoPi
                    Dim s = CurveSeg.Arc(g.Center, g.Normal, v0, g.Radius, 0, ang, 0, 0)
                    s.P0 = starts(k) : s.P1 = ends(k)
                    pieces.Add(s)
                Else
                    pieces.Add(CurveSeg.Line(starts(k), ends(k), 0, 0))
                End If
                If (k < n - 1 OrElse m_Closed) AndAlso ends(k).DistanceTo(starts((k + 1) Mod n)) > Tol Then pieces.Add(CurveSeg.Line(ends(k), starts((k + 1) Mod n), 0, 0))
            Next
            res.Add(FromSegs(pieces, m_Closed))
            Return res
        End Function

        Public Overrides Sub ReverseCurve()
            Pad()
            Dim n = m_Points.Count
            If n < 2 Then Return
            Dim b = m_Bulges, sw = m_StartWidths, ew = m_EndWidths
            m_Points.Reverse()
            m_Bulges = New List(Of Double) : m_StartWidths = New List(Of Double) : m_EndWidths = New List(Of Double)
            For i = 0 To n - 1
                Dim j = If(i = n - 1, n - 1, n - 2 - i)
                m_Bulges.Add(-b(j)) : m_StartWidths.Add(ew(j)) : m_EndWidths.Add(sw(j))
            Next
        End Sub

        ''' The same vertices as a heavy 2D polyline; transferId hands this polyline's identity in the drawing to it.
        Public Function ConvertTo(transferId As Boolean) As Polyline2d
            Pad()
            Dim p As New Polyline2d With {.m_Closed = m_Closed, .m_Elevation = m_Elevation, .m_Normal = m_Normal, .m_Thickness = m_Thickness}
            p.SetPropertiesFrom(Me)
            For i = 0 To m_Points.Count - 1
                p.m_Positions.Add(New Point3d(m_Points(i).X, m_Points(i).Y, m_Elevation))
                p.m_Bulges.Add(m_Bulges(i)) : p.m_StartWidths.Add(m_StartWidths(i)) : p.m_EndWidths.Add(m_EndWidths(i))
            Next
            If transferId AndAlso Db IsNot Nothing Then HandOverTo(p, True, True)
            Return p
        End Function
    End Class

    ' ---------------------------------------------------------------- heavy polylines and their vertices

    ''' The vertex objects of heavy polylines: each polyline in a drawing owns one vertex object per vertex; the vertex data
    ''' stay in the polyline's own lists, and a vertex object reads and writes them there.
    Friend Module VertexStore
        Public Function VertexIds(owner As Entity, ids As List(Of Long), count As Integer, make As Func(Of Entity)) As List(Of ObjectId)
            If owner.Db Is Nothing Then Return New List(Of ObjectId)
            ids.RemoveAll(Function(h) Not owner.Db.Objects.ContainsKey(h))
            While ids.Count < count
                Dim v = make()
                v.SetPropertiesFrom(owner)
                Dim id = owner.Db.AddObject(v, owner.ObjectId)
                If Not ids.Contains(id.Handle.Value) Then ids.Add(id.Handle.Value)
            End While
            Return ids.Take(count).Select(Function(h) New ObjectId(owner.Db, h)).ToList()
        End Function
        ' Records the polyline in the open transaction before a vertex object changes its data.
        Public Sub Touch(owner As DBObject)
            owner.Db.TransactionManager.TopTransaction?.Remember(owner)
        End Sub
    End Module

    ''' Heavy 2D polyline: vertex positions in the plane of Normal (their Z is the elevation), bulges and widths per vertex.
    Partial Public Class Polyline2d
        Inherits Curve
        Implements IEnumerable
        Friend m_Positions As New List(Of Point3d)
        Friend m_Bulges As New List(Of Double)
        Friend m_StartWidths As New List(Of Double)
        Friend m_EndWidths As New List(Of Double)
        Friend m_VertexIds As New List(Of Long)
        Friend m_Closed As Boolean
        Friend m_Elevation, m_Thickness, m_DefaultStartWidth, m_DefaultEndWidth As Double
        Friend m_Normal As Vector3d = Vector3d.ZAxis
        Friend m_PolyType As Poly2dType = Poly2dType.SimplePoly

        Public Sub New()
        End Sub
        Public Sub New(type As Poly2dType, vertices As Point3dCollection, elevation As Double, closed As Boolean,
                       startWidth As Double, endWidth As Double, bulges As DoubleCollection)
            m_PolyType = type : m_Elevation = elevation : m_Closed = closed
            m_DefaultStartWidth = startWidth : m_DefaultEndWidth = endWidth
            For i = 0 To vertices.Count - 1
                m_Positions.Add(New Point3d(vertices(i).X, vertices(i).Y, elevation))
                m_Bulges.Add(If(bulges IsNot Nothing AndAlso i < bulges.Count, bulges(i), 0))
                m_StartWidths.Add(startWidth) : m_EndWidths.Add(endWidth)
            Next
        End Sub
        ' A drawing may give fewer bulges or widths than vertices: the missing ones are 0.
        Private Sub Pad()
            For Each l In {m_Bulges, m_StartWidths, m_EndWidths}
                While l.Count < m_Positions.Count
                    l.Add(0)
                End While
            Next
        End Sub
        Friend Overrides Function Segs() As List(Of CurveSeg)
            Pad()
            Dim res As New List(Of CurveSeg)
            Dim n = m_Positions.Count
            Dim w = Function(i As Integer) ToWcs(m_Positions(i).X, m_Positions(i).Y, m_Elevation, m_Normal)
            If n = 1 Then res.Add(CurveSeg.Line(w(0), w(0), 0, 0))
            For i = 0 To If(n < 2, -1, If(m_Closed, n - 1, n - 2))
                res.Add(CurveSeg.Bulged(w(i), w((i + 1) Mod n), m_Bulges(i), m_Normal, i, i + 1))
            Next
            Return res
        End Function
        Friend Overrides Function IsClosedCore() As Boolean
            Return m_Closed
        End Function
        Friend Overrides Sub AdoptChild(handle As Long)
            If TypeOf Db.Objects(handle) Is Vertex2d AndAlso Not Db.Objects(handle).IsErased AndAlso Not m_VertexIds.Contains(handle) Then m_VertexIds.Add(handle)
        End Sub
        Friend Overrides Sub DropChild(handle As Long)
            m_VertexIds.Remove(handle)
        End Sub
        Public Overrides Function Clone() As Object
            Dim c = DirectCast(MyBase.Clone(), Polyline2d)
            c.m_VertexIds = New List(Of Long)
            Return c
        End Function
        ''' In a drawing: the ids of the vertex objects; outside one: vertex objects holding copies of the vertex data.
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            If Db Is Nothing Then
                Pad()
                Return Enumerable.Range(0, m_Positions.Count).Select(Function(i) New Vertex2d(m_Positions(i), m_Bulges(i), m_StartWidths(i), m_EndWidths(i), 0)).GetEnumerator()
            End If
            Return VertexIds(Me, m_VertexIds, m_Positions.Count, Function() New Vertex2d()).GetEnumerator()
        End Function
        ''' Adds the vertex's data as the last vertex; in a drawing the vertex object becomes this polyline's.
        Public Function AppendVertex(vertexToAppend As Vertex2d) As ObjectId
            Pad()
            Dim p = vertexToAppend.m_Position
            m_Positions.Add(New Point3d(p.X, p.Y, m_Elevation)) : m_Bulges.Add(vertexToAppend.m_Bulge)
            m_StartWidths.Add(vertexToAppend.m_StartWidth) : m_EndWidths.Add(vertexToAppend.m_EndWidth)
            If Db Is Nothing Then Return ObjectId.Null
            VertexIds(Me, m_VertexIds, m_Positions.Count - 1, Function() New Vertex2d())
            Dim id = Db.AddObject(vertexToAppend, ObjectId)
            If Not m_VertexIds.Contains(id.Handle.Value) Then m_VertexIds.Add(id.Handle.Value)
            Return id
        End Function
        Public Shadows Property Closed As Boolean
            Get
                Return m_Closed
            End Get
            Set(value As Boolean)
                m_Closed = value
            End Set
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return TotalLength
            End Get
        End Property
        Public Property Elevation As Double
            Get
                Return m_Elevation
            End Get
            Set(value As Double)
                m_Elevation = value
                m_Positions = m_Positions.Select(Function(p) New Point3d(p.X, p.Y, value)).ToList()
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
        Public ReadOnly Property PolyType As Poly2dType
            Get
                Return m_PolyType
            End Get
        End Property
        Public Property ConstantWidth As Double
            Get
                If m_StartWidths.Count = 0 Then Return m_DefaultStartWidth
                Dim w = m_StartWidths(0)
                Return If(m_StartWidths.All(Function(x) x = w) AndAlso m_EndWidths.All(Function(x) x = w), w, 0)
            End Get
            Set(value As Double)
                m_StartWidths = m_StartWidths.Select(Function(x) value).ToList()
                m_EndWidths = m_EndWidths.Select(Function(x) value).ToList()
                m_DefaultStartWidth = value : m_DefaultEndWidth = value
            End Set
        End Property
        ' The same vertices as a lightweight polyline (for the measuring that lightweight polylines do).
        Friend Function AsLightweight() As Polyline
            Pad()
            Dim pl As New Polyline With {.m_Closed = m_Closed, .m_Elevation = m_Elevation, .m_Normal = m_Normal, .m_Thickness = m_Thickness}
            pl.SetPropertiesFrom(Me)
            For i = 0 To m_Positions.Count - 1
                pl.AddVertexAt(i, New Point2d(m_Positions(i).X, m_Positions(i).Y), m_Bulges(i), m_StartWidths(i), m_EndWidths(i))
            Next
            Return pl
        End Function
        Friend Shared Function FromLightweight(pl As Polyline) As Polyline2d
            Dim p = pl.ConvertTo(False)
            p.SetPropertiesFrom(pl)
            Return p
        End Function
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim pl = AsLightweight()
            pl.TransformBy(transform)
            m_Normal = pl.m_Normal : m_Elevation = pl.m_Elevation : m_Bulges = pl.m_Bulges : m_Thickness = pl.m_Thickness
            m_StartWidths = pl.m_StartWidths : m_EndWidths = pl.m_EndWidths
            m_Positions = pl.m_Points.Select(Function(p) New Point3d(p.X, p.Y, m_Elevation)).ToList()
        End Sub
        Public Overrides Sub Explode(entitySet As DBObjectCollection)
            AsLightweight().Explode(entitySet)
        End Sub
        Friend Overrides Function SubCurve(a As Double, b As Double) As Curve
            Return FromLightweight(DirectCast(AsLightweight().SubCurve(a, b), Polyline))
        End Function
        Public Overrides Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            Dim res As New DBObjectCollection
            For Each o As Polyline In AsLightweight().GetOffsetCurves(offsetDist)
                res.Add(FromLightweight(o))
            Next
            Return res
        End Function
        ''' Onto a plane parallel to the polyline's own: the same bulges at the projected vertices; otherwise a 3D polyline.
        Public Overrides Function GetProjectedCurve(planeToProjectOn As Plane, projectionDirection As Vector3d) As Curve
            If planeToProjectOn.Normal.CrossProduct(m_Normal).Length > 0.000000001 Then Return MyBase.GetProjectedCurve(planeToProjectOn, projectionDirection)
            Dim p = DirectCast(Clone(), Polyline2d)
            Dim pts = Segs().Select(Function(g) ProjectOn(g.P0, planeToProjectOn, projectionDirection)).Select(Function(q) ToOcs(q, m_Normal)).ToList()
            If m_Positions.Count = 1 Then pts = pts.Take(1).ToList()
            If pts.Count > 0 Then p.m_Elevation = pts(0).Z
            p.m_Positions = pts.Select(Function(q) New Point3d(q.X, q.Y, p.m_Elevation)).ToList()
            If Not m_Closed AndAlso m_Positions.Count > 1 Then
                Dim q = ToOcs(ProjectOn(EndPoint, planeToProjectOn, projectionDirection), m_Normal)
                p.m_Positions.Add(New Point3d(q.X, q.Y, p.m_Elevation))
            End If
            Return p
        End Function
        Public Overrides Sub ReverseCurve()
            Dim pl = AsLightweight()
            pl.ReverseCurve()
            m_Bulges = pl.m_Bulges : m_StartWidths = pl.m_StartWidths : m_EndWidths = pl.m_EndWidths
            m_Positions.Reverse()
        End Sub
    End Class

    Partial Public Class Vertex2d
        Inherits Entity
        Friend m_Position As Point3d
        Friend m_Bulge, m_StartWidth, m_EndWidth As Double
        Public Sub New()
        End Sub
        ''' <summary>
        ''' The tangent argument is ignored and stored nowhere in this stub, unlike the Teigha
        ''' class, which keeps it as the vertex's Tangent.
        ''' </summary>
        Public Sub New(position As Point3d, bulge As Double, startWidth As Double, endWidth As Double, tangent As Double)
            m_Position = position : m_Bulge = bulge : m_StartWidth = startWidth : m_EndWidth = endWidth
        End Sub
        ' The polyline owning this vertex object, and the vertex's index in it.
        Private Function Owner(ByRef i As Integer) As Polyline2d
            If Db Is Nothing OrElse Not Db.Objects.ContainsKey(m_Owner) Then Return Nothing
            Dim pl = TryCast(Db.Objects(m_Owner), Polyline2d)
            If pl Is Nothing Then Return Nothing
            i = pl.m_VertexIds.IndexOf(HandleValue)
            Return If(i >= 0 AndAlso i < pl.m_Positions.Count, pl, Nothing)
        End Function
        Public Property Position As Point3d
            Get
                Dim i As Integer, pl = Owner(i)
                Return If(pl Is Nothing, m_Position, pl.m_Positions(i))
            End Get
            Set(value As Point3d)
                Dim i As Integer, pl = Owner(i)
                m_Position = value
                If pl IsNot Nothing Then Touch(pl) : pl.m_Positions(i) = New Point3d(value.X, value.Y, pl.m_Elevation)
            End Set
        End Property
        Public Property Bulge As Double
            Get
                Dim i As Integer, pl = Owner(i)
                Return If(pl Is Nothing, m_Bulge, pl.m_Bulges(i))
            End Get
            Set(value As Double)
                Dim i As Integer, pl = Owner(i)
                m_Bulge = value
                If pl IsNot Nothing Then Touch(pl) : pl.m_Bulges(i) = value
            End Set
        End Property
        Public Property StartWidth As Double
            Get
                Dim i As Integer, pl = Owner(i)
                Return If(pl Is Nothing, m_StartWidth, pl.m_StartWidths(i))
            End Get
            Set(value As Double)
                Dim i As Integer, pl = Owner(i)
                m_StartWidth = value
                If pl IsNot Nothing Then Touch(pl) : pl.m_StartWidths(i) = value
            End Set
        End Property
        Public Property EndWidth As Double
            Get
                Dim i As Integer, pl = Owner(i)
                Return If(pl Is Nothing, m_EndWidth, pl.m_EndWidths(i))
            End Get
            Set(value As Double)
                Dim i As Integer, pl = Owner(i)
                m_EndWidth = value
                If pl IsNot Nothing Then Touch(pl) : pl.m_EndWidths(i) = value
            End Set
        End Property
        ''' An erased vertex leaves its polyline: its data go from the polyline's lists (and stay on the vertex object).
        Public Overrides Sub [Erase](erasing As Boolean)
            Dim i As Integer, pl = Owner(i)
            If erasing AndAlso pl IsNot Nothing Then
                Touch(pl)
                m_Position = pl.m_Positions(i)
                For Each l In {pl.m_Bulges, pl.m_StartWidths, pl.m_EndWidths}
                    If i < l.Count Then l.RemoveAt(i)
                Next
                pl.m_Positions.RemoveAt(i) : pl.m_VertexIds.RemoveAt(i)
            End If
            MyBase.Erase(erasing)
        End Sub
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Return New Point3d() {Position}
        End Function
    End Class

    ''' 3D polyline: straight segments between vertex positions in world coordinates; the parameter is the vertex index.
    Partial Public Class Polyline3d
        Inherits Curve
        Implements IEnumerable
        Friend m_Positions As New List(Of Point3d)
        Friend m_VertexIds As New List(Of Long)
        Friend m_Closed As Boolean
        Friend m_PolyType As Poly3dType = Poly3dType.SimplePoly

        Public Sub New()
        End Sub
        Public Sub New(type As Poly3dType, vertices As Point3dCollection, closed As Boolean)
            m_PolyType = type : m_Closed = closed
            m_Positions.AddRange(vertices)
        End Sub
        Friend Overrides Function Segs() As List(Of CurveSeg)
            Dim res As New List(Of CurveSeg)
            Dim n = m_Positions.Count
            If n = 1 Then res.Add(CurveSeg.Line(m_Positions(0), m_Positions(0), 0, 0))
            For i = 0 To If(n < 2, -1, If(m_Closed, n - 1, n - 2))
                res.Add(CurveSeg.Line(m_Positions(i), m_Positions((i + 1) Mod n), i, i + 1))
            Next
            Return res
        End Function
        Friend Overrides Function IsClosedCore() As Boolean
            Return m_Closed
        End Function
        Friend Overrides Sub AdoptChild(handle As Long)
            If TypeOf Db.Objects(handle) Is PolylineVertex3d AndAlso Not Db.Objects(handle).IsErased AndAlso Not m_VertexIds.Contains(handle) Then m_VertexIds.Add(handle)
        End Sub
        Friend Overrides Sub DropChild(handle As Long)
            m_VertexIds.Remove(handle)
        End Sub
        Public Overrides Function Clone() As Object
            Dim c = DirectCast(MyBase.Clone(), Polyline3d)
            c.m_VertexIds = New List(Of Long)
            Return c
        End Function
        ''' In a drawing: the ids of the vertex objects; outside one: vertex objects holding copies of the vertex data.
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            If Db Is Nothing Then Return m_Positions.Select(Function(p) New PolylineVertex3d(p)).GetEnumerator()
            Return VertexIds(Me, m_VertexIds, m_Positions.Count, Function() New PolylineVertex3d()).GetEnumerator()
        End Function
        Friend Overrides Sub MoveEnd(atEnd As Boolean, p As Point3d)
            If m_Positions.Count = 0 Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidInput")
            m_Positions(If(atEnd AndAlso Not m_Closed, m_Positions.Count - 1, 0)) = p
        End Sub
        Public Function AppendVertex(vertexToAppend As PolylineVertex3d) As ObjectId
            m_Positions.Add(vertexToAppend.m_Position)
            If Db Is Nothing Then Return ObjectId.Null
            VertexIds(Me, m_VertexIds, m_Positions.Count - 1, Function() New PolylineVertex3d())
            Dim id = Db.AddObject(vertexToAppend, ObjectId)
            If Not m_VertexIds.Contains(id.Handle.Value) Then m_VertexIds.Add(id.Handle.Value)
            Return id
        End Function
        Public Shadows Property Closed As Boolean
            Get
                Return m_Closed
            End Get
            Set(value As Boolean)
                m_Closed = value
            End Set
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return TotalLength
            End Get
        End Property
        Public ReadOnly Property PolyType As Poly3dType
            Get
                Return m_PolyType
            End Get
        End Property
        Public Overrides ReadOnly Property IsPlanar As Boolean
            Get
                Return IsFlat(m_Positions)
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            m_Positions = m_Positions.Select(Function(p) p.TransformBy(transform)).ToList()
        End Sub
        Public Overrides Sub Explode(entitySet As DBObjectCollection)
            For Each g In Segs()
                Dim ln As New Line(g.P0, g.P1)
                ln.SetPropertiesFrom(Me)
                entitySet.Add(ln)
            Next
        End Sub
        Private Function WithPoints(pts As IEnumerable(Of Point3d), closed As Boolean) As Polyline3d
            Dim p As New Polyline3d(m_PolyType, New Point3dCollection(pts.ToArray()), closed)
            p.SetPropertiesFrom(Me)
            Return p
        End Function
        Friend Overrides Function SubCurve(a As Double, b As Double) As Curve
            Dim s = SegsBetween(a, b)
            Return WithPoints(s.Select(Function(g) g.P0).Concat({s(s.Count - 1).P1}), False)
        End Function
        Public Overrides Function GetProjectedCurve(planeToProjectOn As Plane, projectionDirection As Vector3d) As Curve
            Return WithPoints(m_Positions.Select(Function(p) ProjectOn(p, planeToProjectOn, projectionDirection)), m_Closed)
        End Function
        ''' Offsets a flat 3D polyline in its own plane.
        Public Overrides Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            If Not IsPlanar Then Throw New Teigha.Runtime.Exception(ErrorStatus.NotApplicable, "eNotApplicable")
            Dim n = PlaneNormal(m_Positions)
            Dim pl As New Polyline With {.m_Normal = n, .m_Closed = m_Closed}
            If m_Positions.Count > 0 Then pl.m_Elevation = ToOcs(m_Positions(0), n).Z
            For Each p In m_Positions
                Dim o = ToOcs(p, n)
                pl.AddVertexAt(pl.NumberOfVertices, New Point2d(o.X, o.Y), 0, 0, 0)
            Next
            Dim res As New DBObjectCollection
            For Each o As Polyline In pl.GetOffsetCurves(offsetDist)
                res.Add(WithPoints(Enumerable.Range(0, o.NumberOfVertices).Select(Function(i) o.GetPoint3dAt(i)), m_Closed))
            Next
            Return res
        End Function
        Public Overrides Sub ReverseCurve()
            m_Positions.Reverse()
        End Sub
    End Class

    Partial Public Class PolylineVertex3d
        Inherits Entity
        Friend m_Position As Point3d
        Public Sub New()
        End Sub
        Public Sub New(point As Point3d)
            m_Position = point
        End Sub
        Private Function Owner(ByRef i As Integer) As Polyline3d
            If Db Is Nothing OrElse Not Db.Objects.ContainsKey(m_Owner) Then Return Nothing
            Dim pl = TryCast(Db.Objects(m_Owner), Polyline3d)
            If pl Is Nothing Then Return Nothing
            i = pl.m_VertexIds.IndexOf(HandleValue)
            Return If(i >= 0 AndAlso i < pl.m_Positions.Count, pl, Nothing)
        End Function
        Public Property Position As Point3d
            Get
                Dim i As Integer, pl = Owner(i)
                Return If(pl Is Nothing, m_Position, pl.m_Positions(i))
            End Get
            Set(value As Point3d)
                Dim i As Integer, pl = Owner(i)
                m_Position = value
                If pl IsNot Nothing Then Touch(pl) : pl.m_Positions(i) = value
            End Set
        End Property
        ''' An erased vertex leaves its polyline: its position goes from the polyline's list (and stays on the vertex object).
        Public Overrides Sub [Erase](erasing As Boolean)
            Dim i As Integer, pl = Owner(i)
            If erasing AndAlso pl IsNot Nothing Then
                Touch(pl)
                m_Position = pl.m_Positions(i)
                pl.m_Positions.RemoveAt(i) : pl.m_VertexIds.RemoveAt(i)
            End If
            MyBase.Erase(erasing)
        End Sub
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Return New Point3d() {Position}
        End Function
    End Class

End Namespace

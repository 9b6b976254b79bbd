' Models one triangle of a surface from three AutoCAD Point3d vertices, with optional vertex
' indices, and derives measures from them: areas, slope and aspect from the face normal, centroid,
' winding, point containment, contour segments at a fixed interval, edge points reaching a target
' grade from an outside point, the grade range seen from a point, and the volume to a matching
' triangle. Members recompute from the three vertex fields on each call, so nothing is cached and
' setting a vertex property takes effect at once. Segments supplies the three edges, with their
' indices, to ExitPoints and GradeRange. Clockwise and Encloses use only X and Y, while Area3D,
' Normal, Slope and Aspect also use Z.
Imports Autodesk.AutoCAD.Geometry
Imports System.Math

Public Class Triangle
    Private _P1 As Point3d
    Private _P2 As Point3d
    Private _P3 As Point3d
    Private _ID As Integer
    ''' <summary>
    ''' Vertex indices passed into each Segment; the constructors without explicit indices set them
    ''' to -1.
    ''' </summary>
    Private _I1 As Integer
    Private _I2 As Integer
    Private _I3 As Integer
    Public Property PointA As Point3d
        Get
            Return _P1
        End Get
        Set(value As Point3d)
            _P1 = value
        End Set
    End Property
    Public Property PointB As Point3d
        Get
            Return _P2
        End Get
        Set(value As Point3d)
            _P2 = value
        End Set
    End Property
    Public Property PointC As Point3d
        Get
            Return _P3
        End Get
        Set(value As Point3d)
            _P3 = value
        End Set
    End Property
    ''' <summary>
    ''' Heron's formula on the three side lengths: sides 3, 4 and 5 give s2 = 6 and Sqrt(6 * 3 * 2 *
    ''' 1) = 6. For nearly collinear vertices, rounding can make the product slightly negative, and
    ''' Sqrt then returns NaN.
    ''' </summary>
    Public ReadOnly Property Area2D() As Double
        Get
            Dim side1, side2, side3, s2 As Double

            side1 = SupGenMath.Distance(_P1, _P2, False)
            side2 = SupGenMath.Distance(_P2, _P3, False)
            side3 = SupGenMath.Distance(_P3, _P1, False)

            s2 = (side1 + side2 + side3) / 2

            Return Sqrt(s2 * (s2 - side1) * (s2 - side2) * (s2 - side3))

        End Get
    End Property
    ''' <summary>
    ''' Half the length of the cross product of edges AB and AC; (0,0,0), (2,0,0), (0,2,0) give a
    ''' normal of (0,0,4) and an area of 2.
    ''' </summary>
    Public ReadOnly Property Area3D() As Double
        Get
            Dim v1x, v1y, v1z As Double
            Dim v2x, v2y, v2z As Double
            Dim nx, ny, nz As Double

            v1x = _P2.X - _P1.X
            v1y = _P2.Y - _P1.Y
            v1z = _P2.Z - _P1.Z
            v2x = _P3.X - _P1.X
            v2y = _P3.Y - _P1.Y
            v2z = _P3.Z - _P1.Z
            nx = v1y * v2z - v2y * v1z
            ny = -1 * (v1x * v2z - v2x * v1z)
            nz = v1x * v2y - v2x * v1y

            Return 0.5 * Math.Sqrt(nx * nx + ny * ny + nz * nz)

        End Get
    End Property
    ''' <summary>
    ''' Direction the face slopes toward, in degrees, taken from the horizontal parts of the face
    ''' normal; a horizontal face returns -1.
    ''' </summary>
    Public ReadOnly Property Aspect() As Double
        Get
            Dim normalX, normalY, normalZ As Double
            Dim xyMagnitude As Double
            Dim interAspect As Double
            Dim RetAsp As Double

            normalX = (_P2.Y - _P1.Y) * (_P3.Z - _P1.Z) - (_P3.Y - _P1.Y) * (_P2.Z - _P1.Z)
            normalY = (_P2.Z - _P1.Z) * (_P3.X - _P1.X) - (_P3.Z - _P1.Z) * (_P2.X - _P1.X)
            normalZ = (_P2.X - _P1.X) * (_P3.Y - _P1.Y) - (_P3.X - _P1.X) * (_P2.Y - _P1.Y)

            ' Same percent slope as the Slope property, used here only to detect a face with no
            ' horizontal normal component.
            xyMagnitude = 100 * ((normalX ^ 2 + normalY ^ 2) ^ 0.5 / normalZ)

            interAspect = Math.Atan(normalY / normalX)
            If xyMagnitude <> 0 Then
                Dim SlopeAngle As Double
                ' 57.296 converts radians to degrees; the angle from +X is then turned into a
                ' bearing from +Y toward +X, e.g. normalX > 0 with normalY = normalX gives atan 45
                ' and 90 - 45 = 45.
                SlopeAngle = interAspect * 57.296
                If normalX = 0 Then
                    ' Normal along the Y axis: 180 when it points toward -Y, otherwise 360.
                    RetAsp = IIf(normalY < 0, 180, 360)
                Else
                    If (normalX >= 0) Then
                        RetAsp = 90 - SlopeAngle
                    Else
                        RetAsp = 270 - SlopeAngle
                    End If
                End If

            Else
                RetAsp = -1
            End If


            Return RetAsp

        End Get
    End Property
    ''' <summary>
    ''' Mean of the three vertices; when RndDec is 0 or more, each coordinate is passed through
    ''' SupGenDouble.RoundTo with that many decimals.
    ''' </summary>
    Public Overloads ReadOnly Property Centroid(Optional RndDec As Integer = -1) As Point3d
        Get
            Dim xc, yc, zc As Double
            Dim RetPnt As Point3d

            xc = (_P1.X + _P2.X + _P3.X) / 3
            yc = (_P1.Y + _P2.Y + _P3.Y) / 3
            zc = (_P1.Z + _P2.Z + _P3.Z) / 3

            If RndDec > -1 Then
                RetPnt = New Point3d(SupGenDouble.RoundTo(xc, RndDec), SupGenDouble.RoundTo(yc, RndDec), SupGenDouble.RoundTo(zc, RndDec))
            Else
                RetPnt = New Point3d(xc, yc, zc)
            End If

            Return RetPnt

        End Get

    End Property
    ''' <summary>
    ''' Sign of the XY cross product of AB and AC, so Z is ignored and collinear vertices return
    ''' False.
    ''' </summary>
    Public Function Clockwise() As Boolean

        Return ((_P2.X - _P1.X) * (_P3.Y - _P1.Y) - (_P3.X - _P1.X) * (_P2.Y - _P1.Y)) < 0

    End Function
    ''' <summary>
    ''' Copies only the vertices; the new triangle's indices are -1 because that constructor sets
    ''' them so.
    ''' </summary>
    Public Function Clone() As Triangle

        Return New Triangle(_P1, _P2, _P3)

    End Function
    ''' <summary>
    ''' Returns one horizontal segment per contour level that crosses the triangle, found by linear
    ''' interpolation along the two edges that span the level.
    ''' </summary>
    Public Function Contours(ConInt As Double) As List(Of Segment)
        Dim RetSgs As New List(Of Segment)
        Dim ElvMin, ElvMax As Double
        Dim TriDltZ1, TriDltZ2, TriDltZ3 As Double
        Dim IntX1, IntY1, IntX2, IntY2, IntX3, IntY3 As Double
        Dim BegInt, EndInt As Double

        ElvMin = Double.MaxValue
        ElvMax = Double.MinValue

        ElvMin = Math.Min(_P1.Z, ElvMin)
        ElvMax = Math.Max(_P1.Z, ElvMax)
        ElvMin = Math.Min(_P2.Z, ElvMin)
        ElvMax = Math.Max(_P2.Z, ElvMax)
        ElvMin = Math.Min(_P3.Z, ElvMin)
        ElvMax = Math.Max(_P3.Z, ElvMax)

        ' Levels run from the rounded lowest vertex to the rounded highest in ConInt steps;
        ' RoundBy gets the interval with opposite signs for the two ends.
        BegInt = SupGenDouble.RoundBy(ElvMin, ConInt)
        EndInt = SupGenDouble.RoundBy(ElvMax, -ConInt)

        For ConEle As Double = BegInt To EndInt Step ConInt
            ' A vertex lying exactly on the level is nudged to count as slightly above it, so no
            ' delta is zero and Sign always sorts each vertex to one side.
            TriDltZ1 = IIf(SupGenDouble.Subtract(_P1.Z, ConEle).Equals(0.0), 0.00000001, _P1.Z - ConEle)
            TriDltZ2 = IIf(SupGenDouble.Subtract(_P2.Z, ConEle).Equals(0.0), 0.00000001, _P2.Z - ConEle)
            TriDltZ3 = IIf(SupGenDouble.Subtract(_P3.Z, ConEle).Equals(0.0), 0.00000001, _P3.Z - ConEle)
            ' All vertices on one side of the level means no crossing.
            If TriDltZ1 >= 0 AndAlso _
               TriDltZ2 >= 0 AndAlso _
               TriDltZ3 >= 0 Then
                Continue For
            End If
            If TriDltZ1 <= 0 AndAlso _
            TriDltZ2 <= 0 AndAlso _
            TriDltZ3 <= 0 Then
                Continue For
            End If
            ' The vertex whose sign differs from both others is alone on its side, and the level
            ' crosses its two edges. Example: P1.Z = 10, P3.Z = 20, level 15 give deltas -5 and 5,
            ' so the point lies 5 / 10 = 0.5 of the way from P1 to P3.
            If Sign(TriDltZ1) <> Sign(TriDltZ2) AndAlso Sign(TriDltZ1) <> Sign(TriDltZ3) Then
                IntX1 = _P1.X - TriDltZ1 * (_P3.X - _P1.X) / (TriDltZ3 - TriDltZ1)
                IntY1 = _P1.Y - TriDltZ1 * (_P3.Y - _P1.Y) / (TriDltZ3 - TriDltZ1)
                IntX2 = _P1.X - TriDltZ1 * (_P2.X - _P1.X) / (TriDltZ2 - TriDltZ1)
                IntY2 = _P1.Y - TriDltZ1 * (_P2.Y - _P1.Y) / (TriDltZ2 - TriDltZ1)
                RetSgs.Add(New Segment(IntX1, IntY1, ConEle, IntX2, IntY2, ConEle))
            ElseIf Sign(TriDltZ2) <> Sign(TriDltZ1) AndAlso Sign(TriDltZ2) <> Sign(TriDltZ3) Then
                IntX1 = _P2.X - TriDltZ2 * (_P3.X - _P2.X) / (TriDltZ3 - TriDltZ2)
                IntY1 = _P2.Y - TriDltZ2 * (_P3.Y - _P2.Y) / (TriDltZ3 - TriDltZ2)
                IntX2 = _P2.X - TriDltZ2 * (_P1.X - _P2.X) / (TriDltZ1 - TriDltZ2)
                IntY2 = _P2.Y - TriDltZ2 * (_P1.Y - _P2.Y) / (TriDltZ1 - TriDltZ2)
                RetSgs.Add(New Segment(IntX1, IntY1, ConEle, IntX2, IntY2, ConEle))
            ElseIf Sign(TriDltZ3) <> Sign(TriDltZ1) AndAlso Sign(TriDltZ3) <> Sign(TriDltZ2) Then
                IntX1 = _P3.X - TriDltZ3 * (_P1.X - _P3.X) / (TriDltZ1 - TriDltZ3)
                IntY1 = _P3.Y - TriDltZ3 * (_P1.Y - _P3.Y) / (TriDltZ1 - TriDltZ3)
                IntX2 = _P3.X - TriDltZ3 * (_P2.X - _P3.X) / (TriDltZ2 - TriDltZ3)
                IntY2 = _P3.Y - TriDltZ3 * (_P2.Y - _P3.Y) / (TriDltZ2 - TriDltZ3)
                RetSgs.Add(New Segment(IntX1, IntY1, ConEle, IntX2, IntY2, ConEle))
            End If
        Next ConEle
        Return RetSgs

    End Function
    Public ReadOnly Property ElevationAt(ChkPnt As Point3d) As Double
        Get
            Dim Pntv1 As Point3d
            Dim Pntv2 As Point3d
            Dim Pntv3 As Point3d
            Dim DltX, DltY, DltZ As Double
            Dim U, V, W As Double
            Dim plane As Double
            Dim Z As Double
            Dim prcint As Double
            Dim length As Double

            Pntv1 = _P1
            Pntv2 = _P2
            Pntv3 = _P3

            ' Face normal by cross product, scaled to unit length as U, V, W, with plane as the
            ' offset d in U*x + V*y + W*z + d = 0 through the first vertex.
            DltX = (Pntv2.Y - Pntv1.Y) * (Pntv3.Z - Pntv1.Z) - (Pntv2.Z - Pntv1.Z) * (Pntv3.Y - Pntv1.Y)
            DltY = (Pntv2.Z - Pntv1.Z) * (Pntv3.X - Pntv1.X) - (Pntv2.X - Pntv1.X) * (Pntv3.Z - Pntv1.Z)
            DltZ = (Pntv2.X - Pntv1.X) * (Pntv3.Y - Pntv1.Y) - (Pntv2.Y - Pntv1.Y) * (Pntv3.X - Pntv1.X)

            length = (DltX ^ 2 + DltY ^ 2 + DltZ ^ 2) ^ 0.5

            U = DltX / length
            V = DltY / length
            W = DltZ / length
            plane = -U * Pntv1.X - V * Pntv1.Y - W * Pntv1.Z

            Z = -(plane + U * ChkPnt.X + V * ChkPnt.Y + W) / W

            prcint = (Z + 1)

            Return prcint

        End Get
    End Property
    Public ReadOnly Property ElevationA() As Double
        Get
            Dim El1 As Double

            El1 = _P1.Z

            Return El1

        End Get
    End Property
    Public ReadOnly Property ElevationB() As Double
        Get
            Dim El2 As Double

            El2 = _P2.Z

            Return El2

        End Get
    End Property
    Public ReadOnly Property ElevationC() As Double
        Get
            Dim El3 As Double

            El3 = _P3.Z

            Return El3

        End Get
    End Property
    ''' <summary>
    ''' Computes the side of each edge line that ChkPnt lies on in XY; the point is inside unless it
    ''' is on both sides of some edges, so points on an edge or vertex count as enclosed.
    ''' </summary>
    Public Function Encloses(ChkPnt As Point3d) As Boolean
        Dim sign1, sign2, sign3 As Double
        Dim HasNeg, HasPos As Boolean

        sign1 = (ChkPnt.X - _P2.X) * (_P1.Y - _P2.Y) - (_P1.X - _P2.X) * (ChkPnt.Y - _P2.Y)
        sign2 = (ChkPnt.X - _P3.X) * (_P2.Y - _P3.Y) - (_P2.X - _P3.X) * (ChkPnt.Y - _P3.Y)
        sign3 = (ChkPnt.X - _P1.X) * (_P3.Y - _P1.Y) - (_P3.X - _P1.X) * (ChkPnt.Y - _P1.Y)

        HasNeg = (sign1 < 0) OrElse (sign2 < 0) OrElse (sign3 < 0)
        HasPos = (sign1 > 0) OrElse (sign2 > 0) OrElse (sign3 > 0)

        If HasNeg AndAlso HasPos Then
            Return False
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Searches each edge for points whose grade from IntPnt, rounded to DecMth decimals, equals
    ''' ExtGrd, and returns those not at IntPnt itself.
    ''' </summary>
    Public Function ExitPoints(IntPnt As Point3d, ExtGrd As Double, Optional DecMth As Integer = 2) As List(Of Point3d)
        Dim fnd As Boolean
        Dim fndPnt, TriCen As Point3d
        Dim TriGrd As Double
        Dim TopPnts As New List(Of Point3d)
        Dim TriSgs As List(Of Segment)
        Dim EndPnts, TriPnts As New List(Of Point3d)
        Dim TriSgLen As Double
        Dim TriInc As Double
        Dim TriGrds As List(Of Double)

        TriCen = Nothing
        TriGrd = 0
        ' Segments builds new Segment objects on every call, so reversing an edge below leaves the
        ' triangle unchanged.
        TriSgs = Me.Segments
        For Each TriSg As Segment In TriSgs
            TriSgLen = TriSg.Length2D
            ' A flat edge is sampled in 32000 steps, and the sample with the grade closest to
            ' ExtGrd is kept only if it rounds to ExtGrd exactly.
            If TriSg.IsFlat() Then
                TriInc = TriSgLen / 32000
                TriGrds = New List(Of Double)
                TriPnts = New List(Of Point3d)
                For TriDst As Double = 0.0 To TriSgLen Step TriInc
                    TriCen = SupGenMath.PntOnLine(TriSg.BegPnt, TriSg.EndPnt, TriDst)
                    TriGrd = SupGenMath.GradePerc(IntPnt, TriCen)
                    TriPnts.Add(TriCen)
                    TriGrds.Add(TriGrd)
                Next TriDst
                Dim TriClo As Double = SupGenDouble.Closest(TriGrds, ExtGrd, False)
                If SupGenDouble.RoundTo(TriClo, DecMth) = ExtGrd Then
                    Dim TriInd = TriGrds.IndexOf(TriClo)
                    EndPnts.Add(TriPnts(TriInd))
                End If
            Else
                ' Non-flat edges are oriented uphill, then bisected on the fraction 0..1 along the
                ' edge, moving toward the end whose grade lies nearer ExtGrd; each pass stops on a
                ' rounded match or once the interval is narrower than 1e-8.
                If Not TriSg.IsUphill() Then
                    TriSg.Reverse()
                End If
                Dim BegPrc As Double = 0.0
                Dim EndPrc As Double = 1.0
                Dim FndPrc As Double = 0.5
                fnd = False
                While BegPrc < EndPrc
                    FndPrc = (BegPrc + EndPrc) / 2.0
                    TriCen = SupGenMath.PntOnLine(TriSg.BegPnt, TriSg.EndPnt, TriSgLen * FndPrc)
                    TriGrd = SupGenMath.GradePerc(IntPnt, TriCen)
                    If SupGenDouble.FuzzEqual(EndPrc, BegPrc, 0.00000001) Then Exit While
                    If SupGenDouble.RoundTo(TriGrd, DecMth).Equals(ExtGrd) Then
                        EndPnts.Add(TriCen)
                        fnd = True
                        Exit While
                    ElseIf TriGrd < ExtGrd Then
                        BegPrc = FndPrc
                    ElseIf TriGrd > ExtGrd Then
                        EndPrc = FndPrc
                    End If
                End While
                ' If no match is found, a second bisection compares magnitudes instead, so a
                ' negative ExtGrd can be reached on an uphill edge.
                If Not fnd Then
                    ' find top point pairs
                    BegPrc = 0.0
                    EndPrc = 1.0
                    FndPrc = 0.5
                    While BegPrc < EndPrc
                        FndPrc = (BegPrc + EndPrc) / 2.0
                        TriCen = SupGenMath.PntOnLine(TriSg.BegPnt, TriSg.EndPnt, TriSgLen * FndPrc)
                        TriGrd = SupGenMath.GradePerc(IntPnt, TriCen)
                        If SupGenDouble.FuzzEqual(EndPrc, BegPrc, 0.00000001) Then Exit While
                        If SupGenDouble.RoundTo(TriGrd, DecMth).Equals(ExtGrd) Then
                            EndPnts.Add(TriCen)
                            Exit While
                        ElseIf Math.Abs(TriGrd) < Math.Abs(ExtGrd) Then
                            BegPrc = FndPrc
                        ElseIf Math.Abs(TriGrd) > Math.Abs(ExtGrd) Then
                            EndPrc = FndPrc
                        End If
                    End While
                End If
            End If
        Next TriSg
        ' Drops hits lying within 0.0001 of IntPnt, such as when IntPnt is itself a vertex of the
        ' triangle.
        For Each TriPnt As Point3d In EndPnts
            If SupGenMath.Distance(IntPnt, TriPnt, False) > 0.0001 Then TopPnts.Add(TriPnt)
        Next TriPnt
        Return TopPnts

    End Function
    ''' <summary>
    ''' Samples each edge at 5% steps and returns a two-item list holding the minimum and then the
    ''' maximum grade from ChkPnt to those samples.
    ''' </summary>
    Public Function GradeRange(ChkPnt As Point3d, ExtGrd As Double) As List(Of Double)
        Dim RetRng As New List(Of Double)
        Dim RngMin, RngMax As Double

        RngMin = Double.MaxValue
        RngMax = Double.MinValue
        For Each TriSg As Segment In Segments
            Dim TriCen = New Point3d
            Dim TriGrd As Double = 0.0
            Dim TriLen As Double = TriSg.Length2D
            For TriPrc As Double = 0.0 To 1.0 Step 0.05
                TriCen = SupGenMath.PntOnLine(TriSg.BegPnt, TriSg.EndPnt, TriLen * TriPrc)
                TriGrd = SupGenMath.GradePerc(ChkPnt, TriCen)
                RngMin = Min(RngMin, TriGrd)
                RngMax = Max(RngMax, TriGrd)
            Next TriPrc
        Next TriSg
        RetRng.Add(RngMin)
        RetRng.Add(RngMax)
        Return RetRng

    End Function
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Indices are set to -1, so Segments receives no vertex numbers.
    ''' </summary>
    Public Sub New(ByVal P1 As Point3d, ByVal P2 As Point3d, ByVal P3 As Point3d, Optional ID As Integer = 0)
        _P1 = P1
        _P2 = P2
        _P3 = P3
        _I1 = -1
        _I2 = -1
        _I3 = -1
    End Sub
    Public Sub New(ByVal P1 As Point3d, ByVal P2 As Point3d, ByVal P3 As Point3d, ByVal I1 As Integer, ByVal I2 As Integer, ByVal I3 As Integer)
        _P1 = P1
        _P2 = P2
        _P3 = P3
        _I1 = I1
        _I2 = I2
        _I3 = I3
    End Sub
    ''' <summary>
    ''' Vertices are taken only from a list of exactly three points; any other count leaves all
    ''' three at the default Point3d.
    ''' </summary>
    Public Sub New(PntLst As List(Of Point3d))
        _I1 = -1
        _I2 = -1
        _I3 = -1
        If PntLst.Count = 3 Then
            _P1 = PntLst(0)
            _P2 = PntLst(1)
            _P3 = PntLst(2)
        End If
    End Sub
    ''' <summary>
    ''' Unit normal by the right-hand rule over A, B, C, so it points toward +Z for
    ''' counter-clockwise XY winding; collinear vertices give zero length and NaN components.
    ''' </summary>
    Public ReadOnly Property Normal As Point3d
        Get
            Dim normalX, normalY, normalZ As Double
            Dim lenX As Double
            Dim RetPnt As Point3d

            normalX = (_P2.Y - _P1.Y) * (_P3.Z - _P1.Z) - (_P3.Y - _P1.Y) * (_P2.Z - _P1.Z)
            normalY = (_P2.Z - _P1.Z) * (_P3.X - _P1.X) - (_P3.Z - _P1.Z) * (_P2.X - _P1.X)
            normalZ = (_P2.X - _P1.X) * (_P3.Y - _P1.Y) - (_P3.X - _P1.X) * (_P2.Y - _P1.Y)

            lenX = (normalX ^ 2 + normalY ^ 2 + normalZ ^ 2) ^ 0.5

            normalX = normalX / lenX
            normalY = normalY / lenX
            normalZ = normalZ / lenX

            RetPnt = New Point3d(normalX, normalY, normalZ)
            Return RetPnt

        End Get
    End Property
    ''' <summary>
    ''' Returns a new list on each call, so changing it does not affect the triangle.
    ''' </summary>
    Public ReadOnly Property Points As List(Of Point3d)
        Get
            Dim TriPnts(2) As Point3d
            Dim TriLst As List(Of Point3d)

            TriPnts(0) = _P1
            TriPnts(1) = _P2
            TriPnts(2) = _P3

            TriLst = New List(Of Point3d)(TriPnts)
            Return TriLst
        End Get
    End Property
    ''' <summary>
    ''' Edges AB, BC and CA in that order, each carrying the indices of its two vertices.
    ''' </summary>
    Public ReadOnly Property Segments As List(Of Segment)
        Get
            Dim RetSgs As New List(Of Segment)

            RetSgs.Add(New Segment(_P1, _P2, _I1, _I2))
            RetSgs.Add(New Segment(_P2, _P3, _I2, _I3))
            RetSgs.Add(New Segment(_P3, _P1, _I3, _I1))
            Return RetSgs
        End Get

    End Property
    Public ReadOnly Property SideAB() As Double
        Get
            Return SupGenMath.Distance(_P1, _P2, False)
        End Get
    End Property
    Public ReadOnly Property SideBC() As Double
        Get
            Return SupGenMath.Distance(_P2, _P3, False)
        End Get
    End Property
    Public ReadOnly Property SideCA() As Double
        Get
            Return SupGenMath.Distance(_P3, _P1, False)
        End Get
    End Property
    ''' <summary>
    ''' Percent grade as horizontal over vertical normal length × 100. For (0,0,0), (10,0,1),
    ''' (0,10,0) the normal is (-10, 0, 100), giving 100 × 10 / 100 = 10. The sign follows normalZ,
    ''' so clockwise triangles give a negative value.
    ''' </summary>
    Public ReadOnly Property Slope() As Double
        Get
            Dim normalX, normalY, NormalZ As Double
            Dim xyMagnitude As Double
            Dim RetSlp As Double

            normalX = (_P2.Y - _P1.Y) * (_P3.Z - _P1.Z) - (_P3.Y - _P1.Y) * (_P2.Z - _P1.Z)
            normalY = (_P2.Z - _P1.Z) * (_P3.X - _P1.X) - (_P3.Z - _P1.Z) * (_P2.X - _P1.X)
            NormalZ = (_P2.X - _P1.X) * (_P3.Y - _P1.Y) - (_P3.X - _P1.X) * (_P2.Y - _P1.Y)

            xyMagnitude = 100 * (((normalX ^ 2) + (normalY ^ 2)) ^ 0.5 / NormalZ)

            RetSlp = xyMagnitude
            Return RetSlp

        End Get
    End Property
    ''' <summary>
    ''' Prism volume between this triangle and CmpTri, calculated only when the vertices match in XY
    ''' in the same order; otherwise it is 0. Mean height difference times Area2D: differences of 1,
    ''' 2 and 3 over an area of 2 give 6 × 2 / 3 = 4, positive when CmpTri lies above.
    ''' </summary>
    Public Function Volume(CmpTri As Triangle) As Double
        Dim slice, vol, TriDiff As Double
        Dim DifZ1, DifZ2, DifZ3 As Double
        Dim C1, C2 As Point2d

        vol = 0.0
        C1 = CmpTri.PointA.To2D
        If C1.IsEqualTo(PointA.To2D) Then
            C2 = CmpTri.PointB.To2D
            If C2.IsEqualTo(PointB.To2D) Then
                C2 = CmpTri.PointC.To2D
                If C2.IsEqualTo(PointC.To2D) Then
                    DifZ1 = CmpTri.PointA.Z - PointA.Z
                    DifZ2 = CmpTri.PointB.Z - PointB.Z
                    DifZ3 = CmpTri.PointC.Z - PointC.Z
                    vol = (DifZ1 + DifZ2 + DifZ3) * Area2D / 3
                End If
            End If
        End If

        Return vol

    End Function

End Class

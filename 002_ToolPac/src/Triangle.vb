' Models one surface triangle as three 3D points plus optional vertex indices, and derives
' geometry from them: plan and true area, slope and aspect of its plane, plane height at a point,
' contour segments, volume against a matching triangle, and grades from a point to its edges. Most
' calculations rebuild the cross product of P2−P1 and P3−P1 themselves, so the vertex order sets
' the sign of the normal. Segments builds fresh edge objects carrying the indices on every call,
' and GradeRange and ExitPoints walk those edges, sampling points with SupGenMath.PntOnLine and
' SupGenMath.GradePerc. Every derived value is recomputed from the current points on each call.
Imports Teigha.Geometry
Public Class Triangle
    Private _P1 As Point3d 'First Point
    Private _P2 As Point3d 'Second Point
    Private _P3 As Point3d 'Third Point
    Private _ID As Integer 'ID
    ''' <summary>
    ''' Vertex indices: -1 when the triangle is built from points alone, and 0 after the
    ''' parameterless or list constructor; Segments passes them to its edges.
    ''' </summary>
    Private _I1 As Integer 'Index of P1 
    Private _I2 As Integer 'Index of P2 
    Private _I3 As Integer 'Index of P3 
    ReadOnly Property Area2D As Double 'Planar area
        Get
            ' Heron's formula on the three side lengths: sides 3, 4 and 5 give a semiperimeter of
            ' 6 and sqrt(6·3·2·1) = 6.
            Dim D12 As Double = SupGenMath.Distance(_P1, _P2, False)
            Dim D23 As Double = SupGenMath.Distance(_P2, _P3, False)
            Dim D31 As Double = SupGenMath.Distance(_P3, _P1, False)
            Dim SemPer As Double = 0.5 * (D12 + D23 + D31)
            Return Math.Sqrt(SemPer * (SemPer - D12) * (SemPer - D23) * (SemPer - D31))
        End Get
    End Property

    ReadOnly Property Area3D As Double 'Solid area
        Get
            Dim VecU_i As Double = _P2.X - _P1.X
            Dim VecU_j As Double = _P2.Y - _P1.Y
            Dim VecU_k As Double = _P2.Z - _P1.Z

            Dim VecV_i As Double = _P3.X - _P1.X
            Dim VecV_j As Double = _P3.Y - _P1.Y
            Dim VecV_k As Double = _P3.Z - _P1.Z

            ' Cross product of U = P2−P1 and V = P3−P1; half its length is the area in the
            ' triangle's own plane, e.g. (0,0,0), (3,0,0), (0,4,0) gives normal (0,0,12) and area
            ' 6.
            Dim Norm_i As Double = VecU_j * VecV_k - VecV_j * VecU_k
            Dim Norm_j As Double = -(VecU_i * VecV_k - VecV_i * VecU_k)
            Dim Norm_k As Double = VecU_i * VecV_j - VecV_i * VecU_j

            Return 0.5 * Math.Sqrt(Norm_i * Norm_i + Norm_j * Norm_j + Norm_k * Norm_k)
        End Get
    End Property
    ReadOnly Property Aspect As Double
        Get
            Dim Vx1 As Double = (_P2.Y - _P1.Y) * (_P3.Z - _P1.Z) - (_P3.Y - _P1.Y) * (_P2.Z - _P1.Z)
            Dim Vy1 As Double = (_P2.Z - _P1.Z) * (_P3.X - _P1.X) - (_P3.Z - _P1.Z) * (_P2.X - _P1.X)
            Dim Vz1 As Double = (_P2.X - _P1.X) * (_P3.Y - _P1.Y) - (_P3.X - _P1.X) * (_P2.Y - _P1.Y)
            ' Vrat is only tested for zero: a horizontal plane has no horizontal normal component
            ' and returns -1.
            Dim Vrat As Double = 100 * (Math.Pow(Math.Pow(Vx1, 2) + Math.Pow(Vy1, 2), 0.5) / Vz1)
            Dim AspVal As Double
            Dim VAng As Double = Math.Atan(Vy1 / Vx1)
            If Vrat <> 0 Then
                ' 57.296 turns radians into degrees, and the sign of Vx1 picks the quadrant, so
                ' normal (1,0,1) gives 90; with Vx1 zero, a negative Vy1 gives 180 and any other
                ' gives 360. Reversing the vertex order flips the normal and so shifts the result
                ' by 180.
                Dim VAngG As Double = VAng * 57.296
                If Vx1 = 0 Then
                    AspVal = IIf(Vy1 < 0, 180, 360)
                ElseIf Vx1 > 0 Then
                    AspVal = 90 - VAngG
                Else
                    AspVal = 270 - VAngG
                End If
            Else
                AspVal = -1
            End If
            Return AspVal
        End Get
    End Property
    ReadOnly Property Centroid(Optional ByVal RndDec As Integer = -1) As Point3d
        Get
            Dim CX As Double = (_P1.X + _P2.X + _P3.X) / 3
            Dim cy As Double = (_P1.Y + _P2.Y + _P3.Y) / 3
            Dim cz As Double = (_P1.Z + _P2.Z + _P3.Z) / 3

            ' With RndDec 0 or more, each coordinate goes through SupGenDouble.RoundTo with it;
            ' the default -1 returns the exact average.
            If RndDec > -1 Then 'rounded point
                Return New Point3d(SupGenDouble.RoundTo(CX, RndDec), SupGenDouble.RoundTo(cy, RndDec), SupGenDouble.RoundTo(cz, RndDec))
            Else      'floating point
                Return New Point3d(CX, cy, cz)
            End If
        End Get
    End Property
    Function Clockwise() As Boolean
        ' Twice the signed plan area; a negative value means clockwise with Y pointing up, e.g.
        ' (0,0), (0,1), (1,0) gives -1. The 0.5 does not affect the sign.
        Return 0.5 * ((_P2.X - _P1.X) * (_P3.Y - _P1.Y) - (_P2.Y - _P1.Y) * (_P3.X - _P1.X)) < 0
    End Function
    Function Clone() As Triangle
        ' Built with the point constructor, so the copy's vertex indices are -1.
        Return New Triangle(_P1, _P2, _P3)
    End Function

    Function Contours(ByVal ConInt As Double) As List(Of Segment)
        Dim Cons As New List(Of Segment)
        Dim ElvMin As Double = Double.MaxValue
        Dim ElvMax As Double = Double.MinValue
        ElvMin = Math.Min(_P1.Z, ElvMin)
        ElvMax = Math.Max(_P1.Z, ElvMax)
        ElvMin = Math.Min(_P2.Z, ElvMin)
        ElvMax = Math.Max(_P2.Z, ElvMax)
        ElvMin = Math.Min(_P3.Z, ElvMin)
        ElvMax = Math.Max(_P3.Z, ElvMax)
        ' Contour values run from FstCon to LstCon in steps of ConInt, both ends coming from
        ' SupGenDouble.RoundBy with the interval and its negation.
        Dim FstCon As Double = SupGenDouble.RoundBy(ElvMin, ConInt)
        Dim LstCon As Double = SupGenDouble.RoundBy(ElvMax, -ConInt)
        For ConVal As Double = FstCon To LstCon Step ConInt 'for every contour
            ' A vertex lying on the contour is lifted by 1e-8 so no height is zero; each triangle
            ' crossing a level then has exactly one vertex on the opposite side from the other
            ' two.
            Dim HgtP1 As Double = IIf(SupGenDouble.Subtract(_P1.Z, ConVal).Equals(0), 0.00000001, _P1.Z - ConVal)
            Dim HgtP2 As Double = IIf(SupGenDouble.Subtract(_P2.Z, ConVal).Equals(0), 0.00000001, _P2.Z - ConVal)
            Dim HgtP3 As Double = IIf(SupGenDouble.Subtract(_P3.Z, ConVal).Equals(0), 0.00000001, _P3.Z - ConVal)
            If HgtP1 < 0 OrElse HgtP2 < 0 OrElse HgtP3 < 0 Then 'not all levels are above the contour value
                If HgtP1 > 0 OrElse HgtP2 > 0 OrElse HgtP3 > 0 Then 'not all levels are below the contour value
                    ' The branches find that lone vertex P and interpolate along its two edges to
                    ' where the height is zero, at P − hP·(Q−P)/(hQ−hP). For P1 z 0 at (0,0), P2 z
                    ' 10 at (10,0), P3 z 10 at (0,10) and contour 5, the heights are -5, 5 and 5,
                    ' and the segment runs from (0,5) to (5,0).
                    If Math.Sign(HgtP1) <> Math.Sign(HgtP2) AndAlso Math.Sign(HgtP1) <> Math.Sign(HgtP3) Then
                        Dim PntPX1 As Double = _P1.X - ((HgtP1 * (_P3.X - _P1.X)) / (HgtP3 - HgtP1))
                        Dim PntPY1 As Double = _P1.Y - ((HgtP1 * (_P3.Y - _P1.Y)) / (HgtP3 - HgtP1))
                        Dim PntPX2 As Double = _P1.X - ((HgtP1 * (_P2.X - _P1.X)) / (HgtP2 - HgtP1))
                        Dim PntPY2 As Double = _P1.Y - ((HgtP1 * (_P2.Y - _P1.Y)) / (HgtP2 - HgtP1))
                        Cons.Add(New Segment(PntPX1, PntPY1, ConVal, PntPX2, PntPY2, ConVal))
                    ElseIf Math.Sign(HgtP2) <> Math.Sign(HgtP1) AndAlso Math.Sign(HgtP2) <> Math.Sign(HgtP3) Then
                        Dim PntPX1 As Double = _P2.X - ((HgtP2 * (_P3.X - _P2.X)) / (HgtP3 - HgtP2))
                        Dim PntPY1 As Double = _P2.Y - ((HgtP2 * (_P3.Y - _P2.Y)) / (HgtP3 - HgtP2))
                        Dim PntPX2 As Double = _P2.X - ((HgtP2 * (_P1.X - _P2.X)) / (HgtP1 - HgtP2))
                        Dim PntPY2 As Double = _P2.Y - ((HgtP2 * (_P1.Y - _P2.Y)) / (HgtP1 - HgtP2))
                        Cons.Add(New Segment(PntPX1, PntPY1, ConVal, PntPX2, PntPY2, ConVal))
                    ElseIf Math.Sign(HgtP3) <> Math.Sign(HgtP1) AndAlso Math.Sign(HgtP3) <> Math.Sign(HgtP2) Then
                        Dim PntPX1 As Double = _P3.X - ((HgtP3 * (_P1.X - _P3.X)) / (HgtP1 - HgtP3))
                        Dim PntPY1 As Double = _P3.Y - ((HgtP3 * (_P1.Y - _P3.Y)) / (HgtP1 - HgtP3))
                        Dim PntPX2 As Double = _P3.X - ((HgtP3 * (_P2.X - _P3.X)) / (HgtP2 - HgtP3))
                        Dim PntPY2 As Double = _P3.Y - ((HgtP3 * (_P2.Y - _P3.Y)) / (HgtP2 - HgtP3))
                        Cons.Add(New Segment(PntPX1, PntPY1, ConVal, PntPX2, PntPY2, ConVal))
                    End If
                End If
            End If
        Next
        Return Cons
    End Function

    Function GradeRange(ChkPnt As Point3d, ExtGrd As Double) As List(Of Double)
        Dim PerVals As New List(Of Double)
        Dim GrdMn As Double = Double.MaxValue
        Dim GrdMx As Double = Double.MinValue
        ' Samples each edge in 5% steps of its plan length and records the smallest and largest
        ' grade from ChkPnt to the samples; the list holds the minimum, then the maximum.
        For Each SegTri As Segment In Segments
            Dim InsPnt As Point3d = Nothing
            Dim GrdPrc As Double = 0
            Dim SegLen As Double = SegTri.Length2D
            Dim AlpVal As Double = 0
            Do
                InsPnt = SupGenMath.PntOnLine(SegTri.BegPnt, SegTri.EndPnt, SegLen * AlpVal)
                GrdPrc = SupGenMath.GradePerc(ChkPnt, InsPnt)
                GrdMn = Math.Min(GrdMn, GrdPrc)
                GrdMx = Math.Max(GrdMx, GrdPrc)
                AlpVal += 0.05
            Loop Until AlpVal > 1
        Next
        PerVals.Add(GrdMn)
        PerVals.Add(GrdMx)
        Return PerVals
    End Function
    ''' <summary>
    ''' Leaves all points at the origin and the indices at 0.
    ''' </summary>
    Sub New()

    End Sub
    Sub New(ByVal P1 As Point3d, ByVal P2 As Point3d, ByVal P3 As Point3d, Optional ByVal ID As Integer = 0)
        _P1 = P1
        _P2 = P2
        _P3 = P3
        _I1 = -1
        _I2 = -1
        _I3 = -1
    End Sub
    Sub New(ByVal P1 As Point3d, ByVal P2 As Point3d, ByVal P3 As Point3d, ByVal I1 As Integer, ByVal I2 As Integer, ByVal I3 As Integer)
        _P1 = P1
        _P2 = P2
        _P3 = P3
        _I1 = I1
        _I2 = I2
        _I3 = I3
    End Sub
    Sub New(ByVal PntLst As List(Of Point3d))
        ' Any other count leaves the points at their defaults.
        If PntLst.Count = 3 Then
            _P1 = PntLst(0)
            _P2 = PntLst(1)
            _P3 = PntLst(2)
        End If
    End Sub
    Function Encloses(ByVal ChkPnt As Point3d) As Boolean 'Test if a point is inside a triangle
        Dim P1X As Double = _P1.X
        Dim P1Y As Double = _P1.Y
        Dim P2X As Double = _P2.X
        Dim P2Y As Double = _P2.Y
        Dim P3X As Double = _P3.X
        Dim P3Y As Double = _P3.Y
        Dim PX As Double = ChkPnt.X
        Dim PY As Double = ChkPnt.Y
        'get the 3 signed areas of the 3 sub-triangles
        Dim A1 As Double = ((PX - P2X) * (P1Y - P2Y)) - ((P1X - P2X) * (PY - P2Y))
        Dim A2 As Double = ((PX - P3X) * (P2Y - P3Y)) - ((P2X - P3X) * (PY - P3Y))
        Dim A3 As Double = ((PX - P1X) * (P3Y - P1Y)) - ((P3X - P1X) * (PY - P1Y))
        'check if they have the same sign
        Dim FlgNeg As Boolean = (A1 < 0) Or (A2 < 0) Or (A3 < 0)  'if any is negative
        Dim FlgPos As Boolean = (A1 > 0) Or (A2 > 0) Or (A3 > 0)  'if any is positive
        'if all 3 have the same sign, then it lies inside the triangle
        If Not FlgNeg OrElse Not FlgPos Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns edge points whose grade from IntPnt, rounded to DecMth decimals, equals ExtGrd;
    ''' ExtGrd must itself have at most DecMth decimals, since the match is an exact comparison.
    ''' </summary>
    Function ExitPoints(IntPnt As Point3d, ExtGrd As Double, Optional DecMth As Integer = 2) As List(Of Point3d)
        Dim PntLst As New List(Of Point3d)
        Dim ExtPnts As New List(Of Point3d)
        Dim FinPnt As New Point3d
        Dim GrdPrc As Double = 0
        For Each SegTri As Segment In Segments
            Dim SegLen As Double = SegTri.Length2D
            If SegTri.IsFlat Then
                Dim GrdPrcs As New List(Of Double)
                Dim InsPnts As New List(Of Point3d)
                ' A flat edge is scanned in steps of 1/32000 of its length, and the sample whose
                ' grade lies closest to ExtGrd is kept if it rounds to it; IndexOf returns the
                ' first sample with that grade.
                Dim IncVal As Double = SegLen / 32000
                Dim MxPntDis As Double = SegLen
                For AlpVal As Double = 0 To MxPntDis Step IncVal 'try 32000 points along segment 
                    FinPnt = SupGenMath.PntOnLine(SegTri.BegPnt, SegTri.EndPnt, AlpVal)
                    GrdPrc = SupGenMath.GradePerc(IntPnt, FinPnt)
                    InsPnts.Add(FinPnt)
                    GrdPrcs.Add(GrdPrc)
                Next
                Dim ClsGrd As Double = SupGenDouble.Closest(GrdPrcs, ExtGrd, False)
                If SupGenDouble.RoundTo(ClsGrd, DecMth) = ExtGrd Then
                    Dim ClsIdx As Integer = GrdPrcs.IndexOf(ClsGrd)
                    ExtPnts.Add(InsPnts(ClsIdx))
                End If
            Else
                Dim FlgFnd As Integer = 0
                If Not SegTri.IsUphill Then
                    ' Reversing makes the grade rise from BegPnt to EndPnt, so bisection can move
                    ' toward ExtGrd; the edge comes fresh from Segments, so the triangle is not
                    ' changed.
                    SegTri.Reverse()
                End If
                Dim BegAlp As Double = 0
                Dim EndAlp As Double = 1
                Dim MidAlp As Double = 0.5
                Do While BegAlp < EndAlp
                    ' Halves the fraction interval on each pass; after about 27 halvings the
                    ' bounds fall within 1e-8 and the search ends without a match.
                    MidAlp = (BegAlp + EndAlp) / 2
                    FinPnt = SupGenMath.PntOnLine(SegTri.BegPnt, SegTri.EndPnt, SegLen * MidAlp)
                    GrdPrc = SupGenMath.GradePerc(IntPnt, FinPnt)
                    If SupGenDouble.FuzzEqual(EndAlp, BegAlp, 0.00000001) Then Exit Do
                    Dim RndTst As Double = SupGenDouble.RoundTo(GrdPrc, DecMth)
                    If RndTst.Equals(ExtGrd) Then
                        ExtPnts.Add(FinPnt)
                        FlgFnd += 1
                        Exit Do
                    ElseIf GrdPrc < ExtGrd Then
                        BegAlp = MidAlp
                    ElseIf GrdPrc > ExtGrd Then
                        EndAlp = MidAlp
                    End If
                Loop
                If FlgFnd = 0 Then
                    BegAlp = 0 : EndAlp = 1 : MidAlp = 0.5
                    ' The second pass compares magnitudes, for negative targets: a grade whose
                    ' absolute value falls short of |ExtGrd| moves the lower bound up.
                    Do While BegAlp < EndAlp 'Try inverse grade
                        MidAlp = (BegAlp + EndAlp) / 2
                        FinPnt = SupGenMath.PntOnLine(SegTri.BegPnt, SegTri.EndPnt, SegLen * MidAlp)
                        GrdPrc = SupGenMath.GradePerc(IntPnt, FinPnt)
                        If SupGenDouble.FuzzEqual(EndAlp, BegAlp, 0.00000001) Then Exit Do
                        Dim RndTst As Double = SupGenDouble.RoundTo(GrdPrc, DecMth)
                        If RndTst.Equals(ExtGrd) Then
                            ExtPnts.Add(FinPnt)
                            Exit Do
                        ElseIf Math.Abs(GrdPrc) < Math.Abs(ExtGrd) Then
                            BegAlp = MidAlp
                        ElseIf Math.Abs(GrdPrc) > Math.Abs(ExtGrd) Then
                            EndAlp = MidAlp
                        End If
                    Loop
                End If
            End If
        Next
        For Each ExtPnt As Point3d In ExtPnts
            ' Drops any match lying within 0.0001 of IntPnt itself.
            If SupGenMath.Distance(IntPnt, ExtPnt, False) > 0.0001 Then 'remove intersection point
                PntLst.Add(ExtPnt)
            End If
        Next
        Return PntLst
    End Function
    ReadOnly Property Normal As Point3d
        Get
            ' Unit normal from the same cross product as Area3D; collinear points give a zero
            ' length and NaN components.
            Dim Vx1 As Double = (_P2.Y - _P1.Y) * (_P3.Z - _P1.Z) - (_P3.Y - _P1.Y) * (_P2.Z - _P1.Z)
            Dim Vy1 As Double = (_P2.Z - _P1.Z) * (_P3.X - _P1.X) - (_P3.Z - _P1.Z) * (_P2.X - _P1.X)
            Dim Vz1 As Double = (_P2.X - _P1.X) * (_P3.Y - _P1.Y) - (_P3.X - _P1.X) * (_P2.Y - _P1.Y)
            Dim Vv1 As Double = Math.Pow(Math.Pow(Vx1, 2) + Math.Pow(Vy1, 2) + Math.Pow(Vz1, 2), 0.5)
            Vx1 /= Vv1 : Vy1 /= Vv1 : Vz1 /= Vv1
            Return New Point3d(Vx1, Vy1, Vz1)
        End Get
    End Property
    Property ElevationA As Double
        Set(value As Double)
            ' The Point3d is rebuilt with the same X and Y, so only the height changes.
            _P1 = New Point3d(_P1.X, _P1.Y, value)
        End Set
        Get
            Return _P1.Z
        End Get
    End Property
    Property ElevationB As Double
        Set(value As Double)
            _P2 = New Point3d(_P2.X, _P2.Y, value)
        End Set
        Get
            Return _P2.Z
        End Get
    End Property
    Property ElevationC As Double
        Set(value As Double)
            _P3 = New Point3d(_P3.X, _P3.Y, value)
        End Set
        Get
            Return _P3.Z
        End Get
    End Property
    ReadOnly Property ElevationAt(ChkPnt As Point3d) As Double
        Get
            Dim Vx1 As Double = (_P2.Y - _P1.Y) * (_P3.Z - _P1.Z) - (_P2.Z - _P1.Z) * (_P3.Y - _P1.Y)
            Dim Vy1 As Double = (_P2.Z - _P1.Z) * (_P3.X - _P1.X) - (_P2.X - _P1.X) * (_P3.Z - _P1.Z)
            Dim Vz1 As Double = (_P2.X - _P1.X) * (_P3.Y - _P1.Y) - (_P2.Y - _P1.Y) * (_P3.X - _P1.X)
            Dim Vv1 As Double = Math.Pow(Math.Pow(Vx1, 2) + Math.Pow(Vy1, 2) + Math.Pow(Vz1, 2), 0.5)
            Vx1 /= Vv1 : Vy1 /= Vv1 : Vz1 /= Vv1
            ' With unit normal n and d = −n·P1, the plane height is −(d + nx·x + ny·y)/nz; the
            ' extra nz inside the bracket divides out to −1, and the trailing +1 cancels it. A
            ' vertical triangle (nz zero) divides by zero.
            Dim VD1 As Double = -Vx1 * _P1.X - Vy1 * _P1.Y - Vz1 * _P1.Z
            Return -(VD1 + Vx1 * ChkPnt.X + Vy1 * ChkPnt.Y + Vz1) / Vz1 + 1
        End Get
    End Property
    ReadOnly Property Points As List(Of Point3d)
        Get
            ' Returns a new list on each call; editing it does not move the vertices.
            Return New List(Of Point3d)(New Point3d() {_P1, _P2, _P3})
        End Get
    End Property
    ReadOnly Property Segments As List(Of Segment)
        Get
            ' Edges AB, BC and CA with matching indices, built anew on each call.
            Return New List(Of Segment) From {New Segment(_P1, _P2, _I1, _I2),
                                              New Segment(_P2, _P3, _I2, _I3),
                                              New Segment(_P3, _P1, _I3, _I1)}
        End Get
    End Property
    Property PointA As Point3d
        Set(value As Point3d)
            _P1 = value
        End Set
        Get
            Return _P1
        End Get
    End Property
    Property PointB As Point3d
        Set(value As Point3d)
            _P2 = value
        End Set
        Get
            Return _P2
        End Get
    End Property
    Property PointC As Point3d
        Set(value As Point3d)
            _P3 = value
        End Set
        Get
            Return _P3
        End Get
    End Property
    ReadOnly Property SideAB As Double 'Length between P1 and P2
        Get
            Return SupGenMath.Distance(_P1, _P2, False)
        End Get
    End Property
    ReadOnly Property SideBC As Double 'Length between P2 and P3
        Get
            Return SupGenMath.Distance(_P2, _P3, False)
        End Get
    End Property
    ReadOnly Property SideCA As Double 'Length between P3 and P1
        Get
            Return SupGenMath.Distance(_P3, _P1, False)
        End Get
    End Property
    ReadOnly Property Slope As Double 'slope of triangle plane
        Get
            Dim Vx1 As Double = (_P2.Y - _P1.Y) * (_P3.Z - _P1.Z) - (_P3.Y - _P1.Y) * (_P2.Z - _P1.Z)
            Dim Vy1 As Double = (_P2.Z - _P1.Z) * (_P3.X - _P1.X) - (_P3.Z - _P1.Z) * (_P2.X - _P1.X)
            Dim Vz1 As Double = (_P2.X - _P1.X) * (_P3.Y - _P1.Y) - (_P3.X - _P1.X) * (_P2.Y - _P1.Y)
            ' Percent slope: the horizontal normal length over the vertical component, e.g. the
            ' plane z = 0.5x gives 50. Vz1 is twice the signed plan area, so the value is negative
            ' when the vertices run clockwise.
            Return 100 * (Math.Pow(Math.Pow(Vx1, 2) + Math.Pow(Vy1, 2), 0.5) / Vz1)
        End Get
    End Property

    Function Volume(ByVal CmpTri As Triangle) As Double 'find volume between triangles
        Dim VolTot As Double = 0
        ' Compares plan positions vertex by vertex in the same order; any mismatch returns 0.
        If SupExtPoint3d.To2D(CmpTri.PointA).IsEqualTo(SupExtPoint3d.To2D(PointA)) Then
            If SupExtPoint3d.To2D(CmpTri.PointB).IsEqualTo(SupExtPoint3d.To2D(PointB)) Then
                If SupExtPoint3d.To2D(CmpTri.PointC).IsEqualTo(SupExtPoint3d.To2D(PointC)) Then
                    Dim ElvDf1 As Double = CmpTri.PointA.Z - PointA.Z
                    Dim ElvDf2 As Double = CmpTri.PointB.Z - PointB.Z
                    Dim ElvDf3 As Double = CmpTri.PointC.Z - PointC.Z
                    ' Prism volume: the mean height difference times the plan area, positive when
                    ' CmpTri lies higher; plan area 6 with differences 1, 2 and 3 gives 12.
                    VolTot = (ElvDf1 + ElvDf2 + ElvDf3) * Area2D / 3
                End If
            End If
        End If
        Return VolTot
    End Function
End Class

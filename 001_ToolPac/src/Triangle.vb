' Models one triangle of three 3D vertices, which can carry vertex indices, and derives surface
' measures from it. The normal, slope, aspect and plane height each rebuild the cross product of
' AB and AC from the current vertices. Segments turns the edges into Segment objects, and
' GradeRange and ExitPoints walk those edges with PntOnLine and GradePerc. Contours cuts the
' triangle at regular elevations, and Volume compares it with a second triangle over the same plan
' points. Nothing is cached, so every property reflects the vertices at the moment it is read.
Imports Teigha.Geometry

Public Class Triangle
    Public Property PointA() As Point3d
    Public Property PointB() As Point3d
    Public Property PointC() As Point3d
    ''' <summary>
    ''' The vertex indices are set to -1, meaning unknown, as in the list constructor.
    ''' </summary>
    Public Sub New(ByVal P1 As Point3d, ByVal P2 As Point3d, ByVal P3 As Point3d, Optional ByVal ID As Integer = 0)
        PointA = P1
        PointB = P2
        PointC = P3
        _I1 = -1
        _I2 = -1
        _I3 = -1
    End Sub
    Public Sub New(ByVal P1 As Point3d, ByVal P2 As Point3d, ByVal P3 As Point3d, ByVal I1 As Integer, ByVal I2 As Integer, ByVal I3 As Integer)
        PointA = P1
        PointB = P2
        PointC = P3
        _I1 = I1
        _I2 = I2
        _I3 = I3
    End Sub
    ''' <summary>
    ''' This constructor leaves the vertices at their defaults and the indices at 0 rather than -1.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Only a list of exactly three points is taken. Any other count leaves all vertices at their
    ''' default value. The vertex indices are -1, unknown.
    ''' </summary>
    Public Sub New(ByVal PntLst As List(Of Point3d))
        _I1 = -1
        _I2 = -1
        _I3 = -1
        If PntLst.Count = 3 Then
            PointA = PntLst(0)
            PointB = PntLst(1)
            PointC = PntLst(2)
        End If
    End Sub
    ''' <summary>
    ''' The normal is AB × AC scaled to unit length, so a triangle that runs counterclockwise in
    ''' plan points up: A(0,0,0), B(1,0,0), C(0,1,0) gives (0,0,1). Collinear vertices give a zero
    ''' length and NaN components.
    ''' </summary>
    Public ReadOnly Property Normal() As Point3d
        Get
            Dim A As Double = (PointB.Y - PointA.Y) * (PointC.Z - PointA.Z) - (PointC.Y - PointA.Y) * (PointB.Z - PointA.Z)
            Dim B As Double = (PointB.Z - PointA.Z) * (PointC.X - PointA.X) - (PointC.Z - PointA.Z) * (PointB.X - PointA.X)
            Dim C As Double = (PointB.X - PointA.X) * (PointC.Y - PointA.Y) - (PointC.X - PointA.X) * (PointB.Y - PointA.Y)
            Dim LngVec As Double = (A ^ 2 + B ^ 2 + C ^ 2) ^ 0.5
            A /= LngVec
            B /= LngVec
            C /= LngVec
            Dim TriVec As New Point3d(A, B, C)
            Return TriVec
        End Get
    End Property
    Public ReadOnly Property ElevationA() As Double
        Get
            Return PointA.Z
        End Get
    End Property
    Public ReadOnly Property ElevationB() As Double
        Get
            Return PointB.Z
        End Get
    End Property
    Public ReadOnly Property ElevationC() As Double
        Get
            Return PointC.Z
        End Get
    End Property
    Dim _ID As Integer
    ''' <summary>
    ''' These are the indices of A, B and C, passed on to each Segment and to Clone; -1 means
    ''' unknown.
    ''' </summary>
    Dim _I1 As Integer
    Dim _I2 As Integer
    Dim _I3 As Integer
    ''' <summary>
    ''' The edges run A to B, B to C and C to A, each carrying its two vertex indices. Every read
    ''' builds a fresh list.
    ''' </summary>
    Public ReadOnly Property Segments() As List(Of Segment)
        Get
            Dim Rtn As New List(Of Segment)
            Rtn.Add(New Segment(PointA, PointB, _I1, _I2))
            Rtn.Add(New Segment(PointB, PointC, _I2, _I3))
            Rtn.Add(New Segment(PointC, PointA, _I3, _I1))
            Return Rtn
        End Get
    End Property
    Public ReadOnly Property Points() As List(Of Point3d)
        Get
            Dim Rtn As New List(Of Point3d)({PointA, PointB, PointC})
            Return Rtn
        End Get
    End Property
    ''' <summary>
    ''' Averages the three vertices. An RndDec of 0 or more rounds each coordinate with RoundTo.
    ''' A(0,0,0), B(3,0,0), C(0,3,3) gives (1,1,1).
    ''' </summary>
    Public ReadOnly Property Centroid(Optional ByVal RndDec As Integer = -1) As Point3d
        Get
            Dim RtnV(2) As Double
            RtnV(0) = (PointA.X + PointB.X + PointC.X) / 3
            RtnV(1) = (PointA.Y + PointB.Y + PointC.Y) / 3
            RtnV(2) = (PointA.Z + PointB.Z + PointC.Z) / 3
            If RndDec > -1 Then
                Dim Rtn As New Point3d(RoundTo(RtnV(0), RndDec), RoundTo(RtnV(1), RndDec), RoundTo(RtnV(2), RndDec))
                Return Rtn
            Else
                Dim Rtn As New Point3d(RtnV(0), RtnV(1), RtnV(2))
                Return Rtn
            End If
        End Get
    End Property
    ''' <summary>
    ''' Applies Heron's formula to the side lengths from Distance. Sides 3, 4 and 5 give s = 6 and
    ''' sqrt(6·3·2·1) = 6.
    ''' </summary>
    Public ReadOnly Property Area2D() As Double
        Get
            Dim A As Double = Distance(PointA, PointB, False)
            Dim B As Double = Distance(PointB, PointC, False)
            Dim C As Double = Distance(PointC, PointA, False)
            Dim S As Double = (A + B + C) / 2
            Return Math.Sqrt(S * (S - A) * (S - B) * (S - C))
        End Get
    End Property
    ''' <summary>
    ''' Returns half the length of AB × AC, which is the area in space. A(0,0,0), B(2,0,0), C(0,2,5)
    ''' gives N = (0,-10,4) and 0.5·sqrt(116) ≈ 5.39, against a plan area of 2.
    ''' </summary>
    Public ReadOnly Property Area3D() As Double
        Get
            Dim Ax As Double = PointB.X - PointA.X
            Dim Ay As Double = PointB.Y - PointA.Y
            Dim Az As Double = PointB.Z - PointA.Z
            Dim Bx As Double = PointC.X - PointA.X
            Dim BY As Double = PointC.Y - PointA.Y
            Dim Bz As Double = PointC.Z - PointA.Z
            Dim Nx As Double = Ay * Bz - BY * Az
            Dim Ny As Double = -1 * (Ax * Bz - Bx * Az)
            Dim Nz As Double = Ax * BY - Bx * Ay
            Return 0.5 * Math.Sqrt(Nx * Nx + Ny * Ny + Nz * Nz)

        End Get
    End Property
    Public ReadOnly Property SideAB() As Double
        Get
            Return Distance(PointA, PointB, False)
        End Get
    End Property
    Public ReadOnly Property SideBC() As Double
        Get
            Return Distance(PointB, PointC, False)
        End Get
    End Property
    Public ReadOnly Property SideCA() As Double
        Get
            Return Distance(PointC, PointA, False)
        End Get
    End Property
    ''' <summary>
    ''' The result is 100 times the normal's horizontal part over its vertical part. The plane z =
    ''' 0.1x through A(0,0,0), B(1,0,0.1), C(0,1,0) gives A = -0.1, B = 0, C = 1, so the slope is
    ''' 10. Clockwise vertices make C negative, and so the result negative; a vertical triangle has
    ''' C = 0.
    ''' </summary>
    Public ReadOnly Property Slope() As Double
        Get
            Dim A As Double = (PointB.Y - PointA.Y) * (PointC.Z - PointA.Z) - (PointC.Y - PointA.Y) * (PointB.Z - PointA.Z)
            Dim B As Double = (PointB.Z - PointA.Z) * (PointC.X - PointA.X) - (PointC.Z - PointA.Z) * (PointB.X - PointA.X)
            Dim C As Double = (PointB.X - PointA.X) * (PointC.Y - PointA.Y) - (PointC.X - PointA.X) * (PointB.Y - PointA.Y)
            Dim LngVec As Double = (A ^ 2 + B ^ 2) ^ 0.5
            Return 100 * (LngVec / C)
        End Get
    End Property
    ''' <summary>
    ''' Turns the normal's plan direction into degrees, with 57.296 converting from radians. When A
    ''' = 0 the result is 180 or 360, chosen by the sign of B. Otherwise it is 90 or 270 minus the
    ''' angle, chosen by the sign of A. The 10 percent plane gives 270, and a flat triangle gives
    ''' -1.
    ''' </summary>
    Public ReadOnly Property Aspect() As Double
        Get
            Dim Asp As Double
            Dim A As Double = (PointB.Y - PointA.Y) * (PointC.Z - PointA.Z) - (PointC.Y - PointA.Y) * (PointB.Z - PointA.Z)
            Dim B As Double = (PointB.Z - PointA.Z) * (PointC.X - PointA.X) - (PointC.Z - PointA.Z) * (PointB.X - PointA.X)
            Dim C As Double = (PointB.X - PointA.X) * (PointC.Y - PointA.Y) - (PointC.X - PointA.X) * (PointB.Y - PointA.Y)
            Dim Slp As Double = 100 * (((A ^ 2 + B ^ 2) ^ 0.5) / C)
            Dim TanA As Double = Math.Atan(B / A)
            If Slp <> 0 Then
                Dim TanD = TanA * 57.296
                If A = 0 Then
                    Asp = IIf(B < 0, 180, 360)
                ElseIf A > 0 Then
                    Asp = 90 - TanD
                Else
                    Asp = 270 - TanD
                End If
            Else
                Asp = -1
            End If
            Return Asp
        End Get
    End Property
    ''' <summary>
    ''' Tests the sign of the plan cross product of AB and AC. A(0,0), B(0,1), C(1,0) gives -1, so
    ''' True; collinear points give 0, so False.
    ''' </summary>
    Public Function Clockwise() As Boolean
        Return (PointB.X - PointA.X) * (PointC.Y - PointA.Y) - (PointC.X - PointA.X) * (PointB.Y - PointA.Y) < 0
    End Function
    Public Function Clone() As Triangle
        Return New Triangle(PointA, PointB, PointC, _I1, _I2, _I3)
    End Function
    ''' <summary>
    ''' Each d is the plan cross product of an edge with the point, and its sign shows which side of
    ''' that edge the point lies on; Z is ignored. The point is outside only when one d is negative
    ''' and another positive, so points on an edge or a corner count as inside.
    ''' </summary>
    Public Overloads Function Encloses(ByVal ChkPnt As Point3d) As Boolean
        Dim d1 As Double = (ChkPnt.X - PointB.X) * (PointA.Y - PointB.Y) - (PointA.X - PointB.X) * (ChkPnt.Y - PointB.Y)
        Dim d2 As Double = (ChkPnt.X - PointC.X) * (PointB.Y - PointC.Y) - (PointB.X - PointC.X) * (ChkPnt.Y - PointC.Y)
        Dim d3 As Double = (ChkPnt.X - PointA.X) * (PointC.Y - PointA.Y) - (PointC.X - PointA.X) * (ChkPnt.Y - PointA.Y)
        Dim Neg As Boolean = (d1 < 0) OrElse (d2 < 0) OrElse (d3 < 0)
        Dim Pos As Boolean = (d1 > 0) OrElse (d2 > 0) OrElse (d3 > 0)
        If Neg AndAlso Pos Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Solves the unit-normal plane Ax + By + Cz + D = 0 for z at the point's X and Y. The point's
    ''' own Z is ignored, and points outside the triangle are extrapolated. The + C inside the
    ''' bracket lowers the quotient by exactly 1, which the final + 1 restores: on the 10 percent
    ''' plane, x = 5 gives -0.5 + 1 = 0.5.
    ''' </summary>
    Public ReadOnly Property ElevationAt(ByVal ChkPnt As Point3d) As Double
        Get
            Dim A As Double = (PointB.Y - PointA.Y) * (PointC.Z - PointA.Z) - (PointB.Z - PointA.Z) * (PointC.Y - PointA.Y)
            Dim B As Double = (PointB.Z - PointA.Z) * (PointC.X - PointA.X) - (PointB.X - PointA.X) * (PointC.Z - PointA.Z)
            Dim C As Double = (PointB.X - PointA.X) * (PointC.Y - PointA.Y) - (PointB.Y - PointA.Y) * (PointC.X - PointA.X)
            Dim LngVec As Double = (A ^ 2 + B ^ 2 + C ^ 2) ^ 0.5
            A /= LngVec
            B /= LngVec
            C /= LngVec
            Dim D As Double = -A * PointA.X - B * PointA.Y - C * PointA.Z
            Dim z As Double = -(D + A * ChkPnt.X + B * ChkPnt.Y + C) / C
            Return z + 1
        End Get
    End Property
    ''' <summary>
    ''' Samples each edge at fractions 0, 0.05, 0.10 and so on of Length2D until the fraction passes
    ''' 1. Returns two items, the minimum and then the maximum GradePerc from ChkPnt to the samples.
    ''' </summary>
    Public Function GradeRange(ByVal ChkPnt As Point3d, ByVal ExtGrd As Double) As List(Of Double)
        Dim Rtn As New List(Of Double)
        Dim MinGrd As Double = Double.MaxValue
        Dim MaxGrd As Double = Double.MinValue
        For Each CurSeg As Segment In Segments
            Dim CurPnt As Point3d = Nothing
            Dim CurGrd As Double = 0
            Dim SegLen As Double = CurSeg.Length2D
            Dim StaDst As Double = 0
            Do
                CurPnt = PntOnLine(CurSeg.BegPnt, CurSeg.EndPnt, SegLen * StaDst)
                CurGrd = GradePerc(ChkPnt, CurPnt)
                MinGrd = Math.Min(MinGrd, CurGrd)
                MaxGrd = Math.Max(MaxGrd, CurGrd)
                StaDst += 0.05
            Loop Until StaDst > 1
        Next
        Rtn.Add(MinGrd)
        Rtn.Add(MaxGrd)
        Return Rtn
    End Function
    ''' <summary>
    ''' Looks on each edge for a point whose GradePerc from IntPnt, rounded to DecMth decimals,
    ''' equals ExtGrd, so it finds at most one point per edge. The test is an exact Equals, so
    ''' ExtGrd must itself have no more than DecMth decimals, such as 2.5 with DecMth 2.
    ''' </summary>
    Public Function ExitPoints(ByVal IntPnt As Point3d, ByVal ExtGrd As Double, Optional ByVal DecMth As Integer = 2) As List(Of Point3d)
        Dim Rtn As New List(Of Point3d)
        Dim LLst As New List(Of Point3d)
        Dim IPt As New Point3d
        Dim Grd As Double = 0
        For Each CurSeg As Segment In Segments
            Dim SegLen As Double = CurSeg.Length2D
            If CurSeg.IsFlat = False Then
                Dim FndExt As Integer = 0
                ' Turning the edge uphill lets the bisection assume that the grade grows from
                ' start to end.
                If CurSeg.IsUphill = False Then
                    CurSeg.Reverse()
                End If
                Dim Low As Double = 0
                Dim Upr As Double = 1
                Dim Mid As Double = 0.5
                While Low < Upr
                    Mid = (Low + Upr) * 0.5
                    IPt = PntOnLine(CurSeg.BegPnt, CurSeg.EndPnt, SegLen * Mid)
                    Grd = GradePerc(IntPnt, IPt)
                    ' The search stops once the bracket is narrower than 1e-8 of the edge, so a
                    ' grade that is never matched adds no point.
                    If FuzzEqual(Upr, Low, 0.00000001) Then
                        Exit While
                    ElseIf RoundTo(Grd, DecMth).Equals(ExtGrd) Then
                        LLst.Add(IPt)
                        FndExt += 1
                        Exit While
                    ElseIf Grd < ExtGrd Then
                        Low = Mid
                    ElseIf Grd > ExtGrd Then
                        Upr = Mid
                    End If
                End While
                If FndExt = 0 Then
                    Low = 0
                    Upr = 1
                    Mid = 0.5
                    While Low < Upr
                        Mid = (Low + Upr) * 0.5
                        IPt = PntOnLine(CurSeg.BegPnt, CurSeg.EndPnt, SegLen * Mid)
                        Grd = GradePerc(IntPnt, IPt)
                        If FuzzEqual(Upr, Low, 0.00000001) Then
                            Exit While
                        ElseIf RoundTo(Grd, DecMth).Equals(ExtGrd) Then
                            LLst.Add(IPt)
                            Exit While
                        ElseIf Math.Abs(Grd) < Math.Abs(ExtGrd) Then
                            Low = Mid
                        ElseIf Math.Abs(Grd) > Math.Abs(ExtGrd) Then
                            Upr = Mid
                        End If
                    End While
                End If
            Else
                Dim GDsts As New List(Of Double)
                Dim GPnts As New List(Of Point3d)
                ' A flat edge has no uphill order to bisect, so it is sampled in 32000 steps. The
                ' sample whose grade Closest returns is kept if it rounds to ExtGrd, and IndexOf
                ' takes the first position of that value to find its point.
                Dim SDst As Double = SegLen / 32000
                For CDst As Double = 0 To SegLen Step SDst
                    Dim TriPnt As Point3d = PntOnLine(CurSeg.BegPnt, CurSeg.EndPnt, CDst)
                    Dim CSlp As Double = GradePerc(IntPnt, TriPnt)
                    GPnts.Add(TriPnt)
                    GDsts.Add(CSlp)
                Next
                Dim TDst As Double = GDsts.Closest(ExtGrd, False)
                If RoundTo(TDst, DecMth) = ExtGrd Then
                    Dim CPos As Integer = GDsts.IndexOf(TDst)
                    LLst.Add(GPnts(CPos))
                End If
            End If
        Next
        ' Drops points within 0.0001 of IntPnt, so the start point is not reported as its own
        ' exit.
        For Each CurPnt In LLst
            If Distance(IntPnt, CurPnt, False) > 0.0001 Then
                Rtn.Add(CurPnt)
            End If
        Next
        Return Rtn
    End Function
    ''' <summary>
    ''' Cuts the triangle at each elevation from BotEle to TopEle in steps of ConInt. Each elevation
    ''' adds at most one level segment, and levels that miss the triangle add nothing.
    ''' </summary>
    Public Function Contours(ByVal ConInt As Double) As List(Of Segment)
        Dim TopEle As Double
        Dim BotEle As Double
        Dim TriSeg As List(Of Segment)
        TriSeg = New List(Of Segment)
        BotEle = Double.MaxValue
        TopEle = Double.MinValue
        BotEle = Math.Min(PointA.Z, BotEle)
        TopEle = Math.Max(PointA.Z, TopEle)
        BotEle = Math.Min(PointB.Z, BotEle)
        TopEle = Math.Max(PointB.Z, TopEle)
        BotEle = Math.Min(PointC.Z, BotEle)
        TopEle = Math.Max(PointC.Z, TopEle)
        BotEle = RoundBy(BotEle, ConInt)
        TopEle = RoundBy(TopEle, -ConInt)
        For Elev As Double = BotEle To TopEle Step ConInt
            Dim DiffA As Double
            Dim DiffB As Double
            Dim DiffC As Double
            Dim LinSeg As Segment
            Dim LX1 As Double
            Dim LY1 As Double
            Dim LX2 As Double
            Dim LY2 As Double
            Dim MX1 As Double
            Dim MY1 As Double
            Dim MX2 As Double
            Dim MY2 As Double
            Dim NX1 As Double
            Dim NY1 As Double
            Dim NX2 As Double
            Dim NY2 As Double
            ' A vertex that lies exactly on the level is treated as 1e-8 above it, so Math.Sign
            ' never returns 0 and the interpolation denominators below are never zero.
            DiffA = IIf(SupGenDouble.Subtract(PointA.Z, Elev).Equals(0), 0.00000001, PointA.Z - Elev)
            DiffB = IIf(SupGenDouble.Subtract(PointB.Z, Elev).Equals(0), 0.00000001, PointB.Z - Elev)
            DiffC = IIf(SupGenDouble.Subtract(PointC.Z, Elev).Equals(0), 0.00000001, PointC.Z - Elev)
            If DiffA >= 0 AndAlso DiffB >= 0 AndAlso DiffC >= 0 Then
                Continue For
            ElseIf DiffA <= 0 AndAlso DiffB <= 0 AndAlso DiffC <= 0 Then
                Continue For
            End If
            ' Finds the vertex that is alone on its side of the level and interpolates along its
            ' two edges. With A.Z = 0, C.Z = 10 and Elev = 4, DiffA = -4 and DiffC = 6, so the
            ' crossing lies 4/10 of the way from A to C.
            If Math.Sign(DiffA) <> Math.Sign(DiffB) AndAlso Math.Sign(DiffA) <> Math.Sign(DiffC) Then
                LX1 = PointA.X - DiffA * (PointC.X - PointA.X) / (DiffC - DiffA)
                LY1 = PointA.Y - DiffA * (PointC.Y - PointA.Y) / (DiffC - DiffA)
                LX2 = PointA.X - DiffA * (PointB.X - PointA.X) / (DiffB - DiffA)
                LY2 = PointA.Y - DiffA * (PointB.Y - PointA.Y) / (DiffB - DiffA)
                LinSeg = New Segment(LX1, LY1, Elev, LX2, LY2, Elev)
                TriSeg.Add(LinSeg)
            ElseIf Math.Sign(DiffB) <> Math.Sign(DiffA) AndAlso Math.Sign(DiffB) <> Math.Sign(DiffC) Then
                MX1 = PointB.X - DiffB * (PointC.X - PointB.X) / (DiffC - DiffB)
                MY1 = PointB.Y - DiffB * (PointC.Y - PointB.Y) / (DiffC - DiffB)
                MX2 = PointB.X - DiffB * (PointA.X - PointB.X) / (DiffA - DiffB)
                MY2 = PointB.Y - DiffB * (PointA.Y - PointB.Y) / (DiffA - DiffB)
                LinSeg = New Segment(MX1, MY1, Elev, MX2, MY2, Elev)
                TriSeg.Add(LinSeg)
            ElseIf Math.Sign(DiffC) <> Math.Sign(DiffA) AndAlso Math.Sign(DiffC) <> Math.Sign(DiffB) Then
                NX1 = PointC.X - DiffC * (PointA.X - PointC.X) / (DiffA - DiffC)
                NY1 = PointC.Y - DiffC * (PointA.Y - PointC.Y) / (DiffA - DiffC)
                NX2 = PointC.X - DiffC * (PointB.X - PointC.X) / (DiffB - DiffC)
                NY2 = PointC.Y - DiffC * (PointB.Y - PointC.Y) / (DiffB - DiffC)
                LinSeg = New Segment(NX1, NY1, Elev, NX2, NY2, Elev)
                TriSeg.Add(LinSeg)
            End If
        Next
        Return TriSeg
    End Function
    ''' <summary>
    ''' Applies only when CmpTri has the same plan vertices in the same order. The prism volume is
    ''' the mean height difference times Area2D, positive where CmpTri is higher: differences of 1,
    ''' 2 and 3 over an area of 6 give 12. Otherwise the result is 0.
    ''' </summary>
    Public Overloads Function Volume(ByVal CmpTri As Triangle) As Double
        Dim Area As Double = 0
        If (CmpTri.PointA.To2D.IsEqualTo(PointA.To2D) AndAlso CmpTri.PointB.To2D.IsEqualTo(PointB.To2D) AndAlso CmpTri.PointC.To2D.IsEqualTo(PointC.To2D)) Then
            Dim DifA As Double = CmpTri.PointA.Z - PointA.Z
            Dim DifB As Double = CmpTri.PointB.Z - PointB.Z
            Dim DifC As Double = CmpTri.PointC.Z - PointC.Z
            Area = (DifA + DifB + DifC) * Area2D / 3
        End If
        Return Area
    End Function
End Class

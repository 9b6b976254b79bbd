' Provides plane and space geometry helpers. Azimuths are degrees measured clockwise from +Y; math
' angles are radians measured counterclockwise from +X, with converters between the two. Point
' routines build on Azimuth and Distance: PntPolar projects by azimuth, and PntOnLine and
' PntPerpendicular interpolate elevation along a segment. The intersection functions hand back
' solution points through ByRef arguments along with an integer or Boolean outcome. PntInPoly
' counts the crossings that PntIntDirDir reports, and RayPlaneIntersect pairs a plane hit with an
' in-triangle test. No state is kept between calls.
Imports Autodesk.AutoCAD.Geometry

Public Module SupGenMath
    ''' <summary>
    ''' Sweep in degrees from AngPt1's azimuth to AngPt2's azimuth about HubPnt, going clockwise or
    ''' counterclockwise. Adding 360 to one side keeps the result in [0, 360): clockwise from 350 to
    ''' 10 gives 370 - 350 = 20, while counterclockwise from 350 to 10 gives 340.
    ''' </summary>
    Public Function Angle3P(ByVal HubPnt As Point3d, ByVal AngPt1 As Point3d, ByVal AngPt2 As Point3d, ByVal ClkWis As Boolean) As Double
        Dim RetAng As Double
        Dim FstAng As Double = Azimuth(HubPnt, AngPt1)
        Dim ScnAng As Double = Azimuth(HubPnt, AngPt2)
        If ClkWis = True Then
            If ScnAng < FstAng Then ScnAng += 360.0
            RetAng = ScnAng - FstAng
        Else
            If ScnAng > FstAng Then FstAng += 360.0
            RetAng = FstAng - ScnAng
        End If
        Return RetAng
    End Function
    ''' <summary>
    ''' Interior angle at HubPnt by the law of cosines on plan distances, so Z is ignored. The
    ''' result is always between 0 and 180, whatever the turn direction, and it comes back through
    ''' ToDegrees. A zero-length side to the hub makes the denominator zero.
    ''' </summary>
    Public Function AngleInt(ByVal HubPnt As Point3d, ByVal AngPt1 As Point3d, ByVal AngPt2 As Point3d) As Double
        Dim LenAc As Double = Distance(HubPnt, AngPt2, False)
        Dim LenBc As Double = Distance(AngPt1, AngPt2, False)
        Dim LenAb As Double = Distance(HubPnt, AngPt1, False)
        Return ToDegrees(ArcCosine((LenBc ^ 2 - LenAc ^ 2 - LenAb ^ 2) / (-2 * LenAc * LenAb)))
    End Function
    ''' <summary>
    ''' Plan direction in radians from +X counterclockwise, in [0, 2π). A vertical line is handled
    ''' first to avoid dividing by zero; coincident points also land there and return 3π/2. For
    ''' (0,0) to (-1,1), Atan gives -π/4 and adding π gives 3π/4.
    ''' </summary>
    Public Function AngleMath(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Double
        If BegPnt.X = EndPnt.X Then
            If BegPnt.Y < EndPnt.Y Then
                Return Math.PI / 2
            Else
                Return Math.PI + Math.PI / 2
            End If
        Else
            Dim RetAng As Double = Math.Atan((EndPnt.Y - BegPnt.Y) / (EndPnt.X - BegPnt.X))
            If BegPnt.X > EndPnt.X Then
                Return Math.PI + RetAng
            ElseIf RetAng < 0 Then
                Return 2 * Math.PI + RetAng
            End If
            Return RetAng
        End If
    End Function
    ''' <summary>
    ''' Same result as the Point3d overload, taking raw coordinates instead.
    ''' </summary>
    Public Function AngleMath(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Double
        Dim RetAng As Double = 0.0
        If X1 = X2 Then
            If Y1 < Y2 Then
                RetAng = Math.PI / 2
            Else
                RetAng = Math.PI + Math.PI / 2
            End If
        Else
            RetAng = Math.Atan((Y2 - Y1) / (X2 - X1))
            If X1 > X2 Then
                RetAng = Math.PI + RetAng
            ElseIf RetAng < 0 Then
                RetAng = 2 * Math.PI + RetAng
            End If
        End If
        Return RetAng
    End Function
    ''' <summary>
    ''' Inverse cosine in radians, computed as Atan(-x/√(1-x²)) + π/2, since 2·Atan(1) is π/2.
    ''' </summary>
    Public Function ArcCosine(ByVal InVal As Double) As Double
        ' Inputs within 1e-8 of ±1 are pulled just inside the range so the square root never
        ' reaches zero. This keeps dot products of unit vectors that round slightly past ±1
        ' usable.
        If FuzzEqual(InVal, 1.0, 0.00000001) Then
            InVal = 0.999999999999999
        ElseIf FuzzEqual(InVal, -1.0, 0.00000001) Then
            InVal = -0.999999999999999
        End If
        Return Math.Atan(-InVal / Math.Sqrt(-InVal * InVal + 1)) + 2 * Math.Atan(1)
    End Function
    ''' <summary>
    ''' Inverse sine in radians via Atan(x/√(1-x²)). Exactly ±1 returns ±π/2 directly instead of
    ''' dividing by zero.
    ''' </summary>
    Public Function ArcSin(ByVal InVal As Double) As Double
        Dim Denom As Double = Math.Sqrt(-InVal * InVal + 1)
        If Math.Abs(Denom) = 0 Then
            Return If(InVal < 0, -Math.PI / 2, Math.PI / 2)
        Else
            Return Math.Atan(InVal / Denom)
        End If
    End Function
    ''' <summary>
    ''' Azimuth in degrees, clockwise from +Y, in [0, 360). For a delta of (1,1), 90 - 45 gives 45.
    ''' For (-1,1), Atan gives -45, so 90 + 45 = 135, and adding 180 for negative X gives 315.
    ''' </summary>
    Public Function Azimuth(ByVal Point1 As Point3d, ByVal Point2 As Point3d) As Double
        Dim RetVal As Double = 0.0
        Dim DeltaX As Double = Point2.X - Point1.X
        Dim DeltaY As Double = Point2.Y - Point1.Y
        If DeltaY <> 0 AndAlso DeltaX <> 0 Then
            RetVal = 90.0 - Math.Atan(DeltaY / DeltaX) * (180 / Math.PI)
            If DeltaX < 0 Then RetVal += 180.0
        Else
            ' Axis-aligned directions are set directly, which avoids the division. When the two
            ' points coincide, no branch matches and 0 is returned.
            If DeltaY > 0 AndAlso DeltaX = 0 Then
                RetVal = 0.0
            ElseIf DeltaY < 0 AndAlso DeltaX = 0 Then
                RetVal = 180.0
            ElseIf DeltaY = 0 AndAlso DeltaX < 0 Then
                RetVal = 270.0
            ElseIf DeltaY = 0 AndAlso DeltaX > 0 Then
                RetVal = 90.0
            End If
        End If
        Return RetVal
    End Function
    ''' <summary>
    ''' Converts azimuth degrees to math radians. Values above 360 are reduced once; negative
    ''' inputs, and values still above 360, fall through to 0. For example 135 gives 2π - π/4 =
    ''' 7π/4, and 315 gives π - π/4 = 3π/4.
    ''' </summary>
    Public Function Azimuth2Math(ByVal OrgAzi As Double) As Double
        If OrgAzi > 360.0 Then OrgAzi -= 360.0
        If OrgAzi = 0.0 Then
            Return Math.PI / 2
        ElseIf OrgAzi > 0.0 AndAlso OrgAzi < 90.0 Then
            Return (Math.PI / 2 - Deg2Rad(OrgAzi))
        ElseIf OrgAzi = 90.0 Then
            Return 0.0
        ElseIf OrgAzi > 90.0 AndAlso OrgAzi < 180.0 Then
            Return 2 * Math.PI - Deg2Rad(OrgAzi - 90)
        ElseIf OrgAzi = 180.0 Then
            Return 3 * Math.PI / 2
        ElseIf OrgAzi > 180.0 And OrgAzi < 270.0 Then
            Return Math.PI + Deg2Rad(270 - OrgAzi)
        ElseIf OrgAzi = 270.0 Then
            Return Math.PI
        ElseIf OrgAzi > 270.0 And OrgAzi < 360.0 Then
            Return Math.PI - Deg2Rad(OrgAzi - 270.0)
        ElseIf OrgAzi = 360.0 Then
            Return Math.PI / 2
        End If
        Return 0.0
    End Function
    ''' <summary>
    ''' Brings positive azimuths into (0, 360] by repeated subtraction, so 360 stays 360 and 730
    ''' becomes 10. A negative value is shifted by a single 360, so -30 becomes 330 and -400 becomes
    ''' -40.
    ''' </summary>
    Public Function AzimuthNormal(ByVal ChkVal As Double) As Double
        If ChkVal > 0.0 Then
            Do Until ChkVal <= 360.0
                ChkVal -= 360.0
            Loop
        ElseIf ChkVal < 0.0 Then
            ChkVal = 360.0 - Math.Abs(ChkVal)
        End If
        Return ChkVal
    End Function
    ''' <summary>
    ''' Reverses a direction; for inputs in [0, 360) the result stays in [0, 360), e.g. 270 becomes
    ''' 90.
    ''' </summary>
    Public Function AzimuthSouth(ByVal NorAzi As Double) As Double
        Dim SouAng As Double = NorAzi + 180.0
        If SouAng >= 360.0 Then SouAng -= 360.0
        Return SouAng
    End Function
    ''' <summary>
    ''' Azimuth that bisects the angle at HubPnt. MidAng is measured in the sense opposite to
    ''' ClkWis, so the clockwise case starts from ForAzi and the other case starts from BakAzi. With
    ''' a back azimuth of 0 and a forward azimuth of 90, MidAng is 90 when ClkWis is False and 270
    ''' when it is True.
    ''' </summary>
    Public Function AzimuthMiddle(ByVal HubPnt As Point3d, ByVal BakPnt As Point3d, ByVal ForPnt As Point3d, ByVal ClkWis As Boolean) As Double
        Dim RetAzi As Double = -1.0
        Dim BakAzi As Double = Azimuth(HubPnt, BakPnt)
        Dim ForAzi As Double = Azimuth(HubPnt, ForPnt)
        Dim MidAng As Double = Angle3P(HubPnt, BakPnt, ForPnt, Not ClkWis)
        If ClkWis = True Then
            RetAzi = AzimuthNormal(Add(ForAzi, DivideBy(MidAng, 2.0)))
        Else
            RetAzi = AzimuthNormal(Add(BakAzi, DivideBy(MidAng, 2.0)))
        End If
        Return RetAzi
    End Function
    ''' <summary>
    ''' Polyline bulge, tan(sweep/4), for angles in radians. When the start exceeds the end, 2π
    ''' (8·Atan(1)) is taken off the start so the sweep is positive. From 3π/2 to π/2 the sweep is π
    ''' and the bulge is tan(π/4) = 1. Clockwise arcs get a negative bulge.
    ''' </summary>
    Public Function BulgeFromAngles(ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal ClkWis As Boolean) As Double
        Dim NewBulge As Double = 0.0
        Dim Start As Double
        If StartAngle > EndAngle Then
            Start = StartAngle - 8 * Math.Atan(1)
        Else
            Start = StartAngle
        End If
        NewBulge = Math.Tan((EndAngle - Start) / 4.0)
        If ClkWis Then NewBulge = -NewBulge
        Return NewBulge
    End Function
    Public Function Deg2Rad(InVal As Double) As Double
        Dim RetValue As Double
        If InVal = 0.0 Then
            RetValue = 0.0
        Else
            RetValue = Math.PI * (InVal / 180.0)
        End If
        Return RetValue
    End Function
    ''' <summary>
    ''' Plan or 3D straight distance. A call with two points, or with a Boolean third argument,
    ''' resolves to this overload; a numeric third argument selects the bulge overload below.
    ''' </summary>
    Public Function Distance(ByVal Point1 As Point3d, ByVal Point2 As Point3d, Optional Use3D As Boolean = False) As Double
        Dim RetVal As Double
        Dim DeltaX As Double = Point2.X - Point1.X
        Dim DeltaY As Double = Point2.Y - Point1.Y
        If Use3D = False Then
            RetVal = Math.Sqrt(DeltaY * DeltaY + DeltaX * DeltaX)
        Else
            Dim DeltaZ As Double = Point2.Z - Point1.Z
            RetVal = Math.Sqrt(DeltaY * DeltaY + DeltaX * DeltaX + DeltaZ * DeltaZ)
        End If
        Return RetVal
    End Function
    ''' <summary>
    ''' Arc length for a bulged segment, or the chord when the bulge is 0. The included angle is
    ''' 4·Atan|b| and the radius is half the chord over sin(2·Atan|b|). With b = 1 and a chord of 2,
    ''' the angle is π, the radius 1 and the length π. The sign of the bulge does not affect the
    ''' length.
    ''' </summary>
    Public Function Distance(ByVal Point1 As Point3d, ByVal Point2 As Point3d, ByVal BulFac As Double) As Double
        Dim DeltaX As Double = Point2.X - Point1.X
        Dim DeltaY As Double = Point2.Y - Point1.Y
        Dim LinDis As Double = Math.Sqrt(DeltaY * DeltaY + DeltaX * DeltaX)
        If BulFac <> 0.0 Then
            Dim IncAng As Double = Math.Atan(Math.Abs(BulFac)) * 4.0
            Dim CurRad As Double = Math.Abs(LinDis * 0.5 / Math.Sin(Math.Atan(Math.Abs(BulFac)) * 2.0))
            LinDis = Math.Abs(IncAng * CurRad)
        End If
        Return LinDis
    End Function
    ''' <summary>
    ''' Slope as a percent of plan run: a rise of 2 over a run of 50 gives 4. Coincident or
    ''' vertically stacked points return 0 instead of dividing by zero.
    ''' </summary>
    Public Function GradePerc(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Double
        Dim RetVal As Double = 0.0
        Dim DeltaZ As Double = EndPnt.Z - BegPnt.Z
        Dim LinHor As Double = Distance(BegPnt, EndPnt)
        If LinHor <> 0 Then
            RetVal = DeltaZ / LinHor * 100.0
        Else
            RetVal = 0.0
        End If
        Return RetVal
    End Function
    ''' <summary>
    ''' Math radians to azimuth degrees, the reverse of Azimuth2Math. A negative angle is shifted
    ''' once by 2π. Angles beyond 2π, or below -2π, match no branch and return 0. For example, 3π/4
    ''' gives 360 - (135 - 90) = 315.
    ''' </summary>
    Public Function Math2Azimuth(ByVal MthAng As Double) As Double
        If MthAng < 0.0 Then MthAng = Math.PI * 2 + MthAng
        If MthAng = 0.0 Then
            Return 90.0
        ElseIf MthAng > 0.0 And MthAng < Math.PI / 2 Then
            Return (90.0 - Rad2Deg(MthAng))
        ElseIf MthAng = Math.PI / 2 Then
            Return 0.0
        ElseIf MthAng > Math.PI / 2 And MthAng < Math.PI Then
            Return 360.0 - (Rad2Deg(MthAng) - 90.0)
        ElseIf MthAng = Math.PI Then
            Return 270.0
        ElseIf MthAng > Math.PI And MthAng < 3 * Math.PI / 2 Then
            Return (270.0 - (Rad2Deg(MthAng) - 180.0))
        ElseIf MthAng = 3 * Math.PI / 2 Then
            Return 180.0
        ElseIf MthAng > 3 * Math.PI / 2 And MthAng < 2 * Math.PI Then
            Return (180.0 - (Rad2Deg(MthAng) - 270.0))
        ElseIf MthAng = 2 * Math.PI Then
            Return 90.0
        End If
        Return 0.0
    End Function
    ''' <summary>
    ''' Tolerance is applied per axis with a strict less-than, so the test is a square box, not a
    ''' circle. Z is compared only when ConElv is True.
    ''' </summary>
    Public Function PntEqual(ByVal ChkPt1 As Point3d, ByVal ChkPt2 As Point3d, ByVal ConElv As Boolean, Optional ByVal ErrDis As Double = 0.00000001) As Boolean
        If Math.Abs(ChkPt1.X - ChkPt2.X) < ErrDis AndAlso Math.Abs(ChkPt1.Y - ChkPt2.Y) < ErrDis Then
            If ConElv Then
                If Math.Abs(ChkPt1.Z - ChkPt2.Z) < ErrDis Then Return True
            Else
                Return True
            End If
        End If

        Return False

    End Function
    ''' <summary>
    ''' An empty list leaves MinPnt at Double.MaxValue and MaxPnt at Double.MinValue on every axis,
    ''' so the minimum exceeds the maximum.
    ''' </summary>
    Public Sub PntExtents(ByVal ChkPts As List(Of Point3d), ByRef MinPnt As Point3d, ByRef MaxPnt As Point3d)
        Dim MinY As Double = Double.MaxValue
        Dim MinX As Double = Double.MaxValue
        Dim MinZ As Double = Double.MaxValue
        Dim MaxY As Double = Double.MinValue
        Dim MaxX As Double = Double.MinValue
        Dim MaxZ As Double = Double.MinValue

        For Each ChkPnt As Point3d In ChkPts
            MinX = Math.Min(MinX, ChkPnt.X)
            MinY = Math.Min(MinY, ChkPnt.Y)
            MinZ = Math.Min(MinZ, ChkPnt.Z)
            MaxX = Math.Max(MaxX, ChkPnt.X)
            MaxY = Math.Max(MaxY, ChkPnt.Y)
            MaxZ = Math.Max(MaxZ, ChkPnt.Z)
        Next
        MinPnt = New Point3d(MinX, MinY, MinZ)
        MaxPnt = New Point3d(MaxX, MaxY, MaxZ)
    End Sub
    ''' <summary>
    ''' Even-odd ray test in plan. Points outside BndExt are rejected first. A horizontal segment
    ''' runs from ChkPnt to 10 units past the right edge of the extents, and the polygon edges it
    ''' crosses are counted. The caller's list is copied into PolPts before SupExtPoint3d.Closed is
    ''' applied.
    ''' </summary>
    Public Function PntInPoly(ByVal ChkPnt As Point3d, ByVal BndExt As Autodesk.AutoCAD.DatabaseServices.Extents3d, ByVal PntLst As List(Of Point3d), Optional ByVal CntEdg As Boolean = False) As Boolean
        If SupExtExtents3d.Encloses(BndExt, ChkPnt, True) = False Then Return False
        Dim IntCnt As UInt32
        Dim IntTyp As UInt32
        Dim PlgSid As UInt32
        Dim HorPnt, SidPnt As Point3d
        Dim PolPts As New List(Of Point3d)
        Dim ChkInt As Boolean = False
        HorPnt = New Point3d
        SidPnt = New Point3d
        PolPts.AddRange(PntLst)
        PolPts = SupExtPoint3d.Closed(PolPts, True, 0.00000001)
        ' The ray end only needs to lie beyond every vertex in X; its Z of 0 does not matter
        ' because PntIntDirDir uses only X and Y.
        HorPnt = New Point3d(BndExt.MaxPoint.X + 10.0, ChkPnt.Y, 0.0)
        For PlgSid = 0 To PolPts.Count - 2
            IntTyp = PntIntDirDir(ChkPnt, HorPnt, PolPts(PlgSid), PolPts(PlgSid + 1), SidPnt)
            ' Code 1 is counted. A vertex hit (3 or 4) is counted only when the edge's other end
            ' lies above the ray, so a crossing vertex counts once and a touching vertex evenly.
            If IntTyp = 1 Then IntCnt += 1
            If IntTyp = 3 AndAlso PolPts(PlgSid + 1).Y > ChkPnt.Y Then IntCnt += 1
            If IntTyp = 4 AndAlso PolPts(PlgSid).Y > ChkPnt.Y Then IntCnt += 1
        Next
        ' An odd count means inside. An even count falls to the edge test only when CntEdg is set.
        If (IntCnt Mod 2) = 1 Then
            Return True
        ElseIf CntEdg Then
            For Each ChkPnt2 As Point3d In PolPts
                If PntEqual(ChkPnt, ChkPnt2, False) Then Return True
            Next
            For PlgSid = 0 To PolPts.Count - 2
                If PntIsOnLine(PolPts(PlgSid), PolPts(PlgSid + 1), ChkPnt, 0.01) Then Return True
            Next
        End If

        ' ChkInt is never changed, so reaching here returns False.
        Return ChkInt
    End Function
    ''' <summary>
    ''' Parametric intersection of segment 1 (BasPt1 to PrjPt1) with segment 2, in plan. Ua and Ub
    ''' are the positions along each segment. For (0,0)-(2,0) against (1,-1)-(1,1): UaTop = 2, UbTop
    ''' = 2 and BotVal = 4, so Ua = Ub = 0.5 and the hit is at (1,0) with code 1.
    ''' </summary>
    Public Function PntIntDirDir(ByVal BasPt1 As Point3d, ByVal PrjPt1 As Point3d, ByVal BasPt2 As Point3d,
                       ByVal PrjPt2 As Point3d, ByRef RetPnt As Point3d) As Integer
        Dim RetVal As Integer = 0
        Dim X0 As Double = BasPt1.X
        Dim Y0 As Double = BasPt1.Y
        Dim X1 As Double = PrjPt1.X
        Dim Y1 As Double = PrjPt1.Y
        Dim X2 As Double = BasPt2.X
        Dim Y2 As Double = BasPt2.Y
        Dim X3 As Double = PrjPt2.X
        Dim Y3 As Double = PrjPt2.Y
        Dim UaTop As Double = (Y0 - Y2) * (X3 - X2) - (X0 - X2) * (Y3 - Y2)
        Dim UbTop As Double = (Y0 - Y2) * (X1 - X0) - (X0 - X2) * (Y1 - Y0)
        Dim BotVal As Double = (X1 - X0) * (Y3 - Y2) - (Y1 - Y0) * (X3 - X2)
        ' Parallel or collinear input returns 0 and leaves RetPnt unchanged.
        If BotVal <> 0.0 Then    ' Lines are not parallel
            Dim Ua As Double = UaTop / BotVal
            Dim Ub As Double = UbTop / BotVal
            Dim IntX As Double = X0 + Ua * (X1 - X0)
            Dim IntY As Double = Y0 + Ua * (Y1 - Y0)
            RetPnt = New Point3d(IntX, IntY, 0.0)
            ' A hit strictly inside both segments is 1, and a hit outside either segment is 2.
            ' What remains has Ua or Ub exactly 0 or 1. That is 3 or 4 only when it matches a
            ' segment-2 end exactly, and otherwise stays 0.
            If Ua > 0 AndAlso Ua < 1 AndAlso Ub > 0 AndAlso Ub < 1 Then
                RetVal = 1 'Segments intersect
            ElseIf Ua < 0 OrElse Ua > 1 OrElse Ub < 0 OrElse Ub > 1 Then
                RetVal = 2 ' No intersection
            ElseIf RetPnt.X = BasPt2.X AndAlso RetPnt.Y = BasPt2.Y Then
                RetVal = 3 ' Intersection at base point of segment 2
            ElseIf RetPnt.X = PrjPt2.X AndAlso RetPnt.Y = PrjPt2.Y Then
                RetVal = 4 ' Intersection at end point of segment 2
            End If
        End If

        Return RetVal
    End Function
    ''' <summary>
    ''' Line through LinPt1 and LinPt2 against a circle. Solves |LinPt1 + U·d - CenPnt|² = r² as a
    ''' quadratic in U, with U unbounded, so the whole line is used. For (-2,0)-(2,0) against a unit
    ''' circle at the origin: A = 16, B = -16, C = 3 and the discriminant is 64, so U = 0.75 and
    ''' 0.25 give (1,0) and (-1,0).
    ''' </summary>
    Public Function PntIntDirDis(ByVal LinPt1 As Point3d, ByVal LinPt2 As Point3d, ByVal CenPnt As Point3d, ByVal Radius As Double, ByRef SolPt1 As Point3d, ByRef SolPt2 As Point3d) As Integer
        Dim DeltaLinX As Double = LinPt2.X - LinPt1.X
        Dim DeltaLinY As Double = LinPt2.Y - LinPt1.Y
        Dim ACoef As Double = DeltaLinX * DeltaLinX + DeltaLinY * DeltaLinY
        Dim BCoef As Double = 2 * (DeltaLinX * (LinPt1.X - CenPnt.X) + DeltaLinY * (LinPt1.Y - CenPnt.Y))
        Dim CCoef As Double = (LinPt1.X - CenPnt.X) * (LinPt1.X - CenPnt.X) + (LinPt1.Y - CenPnt.Y) * (LinPt1.Y - CenPnt.Y) - Radius * Radius
        Dim DiscVal As Double = BCoef * BCoef - 4 * ACoef * CCoef
        ' A near-zero A means the two line points coincide. Either that case or a negative
        ' discriminant returns 0 and leaves both solution points untouched.
        If (ACoef <= 0.0000001 Or DiscVal < 0.0) Then
            Return 0
        ElseIf DiscVal = 0.0 Then
            Dim U As Double = -BCoef / (2 * ACoef)
            SolPt1 = New Point3d(LinPt1.X + U * DeltaLinX, LinPt1.Y + U * DeltaLinY, 0.0)
            SolPt2 = New Point3d(0.0, 0.0, 0.0)
            Return 1
        Else
            Dim U As Double = (-BCoef + Math.Sqrt(DiscVal)) / (2 * ACoef)
            SolPt1 = New Point3d(LinPt1.X + U * DeltaLinX, LinPt1.Y + U * DeltaLinY, 0.0)
            U = (-BCoef - Math.Sqrt(DiscVal)) / (2 * ACoef)
            SolPt2 = New Point3d(LinPt1.X + U * DeltaLinX, LinPt1.Y + U * DeltaLinY, 0.0)

            Return 2
        End If
    End Function
    ''' <summary>
    ''' Intersects two circles, centres PntOne and PntTwo with radii DisOne and DisTwo, in plan. It
    ''' returns False and leaves the solutions untouched when the circles are too far apart or one
    ''' lies inside the other.
    ''' </summary>
    Public Function PntIntDisDis(ByVal PntOne As Point3d, ByVal DisOne As Double, ByVal PntTwo As Point3d, ByVal DisTwo As Double, ByRef SolPt1 As Point3d, ByRef SolPt2 As Point3d) As Boolean
        Dim RetVal As Boolean = False
        Dim DeltaCirX As Double
        Dim DeltaCirY As Double
        Dim DelCirPnt As Double
        Dim BaseX As Double
        Dim BaseY As Double
        Dim AriCir As Double
        Dim CirWidX As Double
        Dim CirWidY As Double
        Dim BasDis As Double = Distance(PntOne, PntTwo, False)
        If BasDis <= DisOne + DisTwo AndAlso BasDis >= Math.Abs(DisOne - DisTwo) Then
            DeltaCirX = PntTwo.X - PntOne.X
            DeltaCirY = PntTwo.Y - PntOne.Y
            ' Distance from PntOne along the centre line to the foot of the common chord. For
            ' centres (0,0) and (2,0) with both radii 2, this is (4 - 4 + 4)/4 = 1, so the base is
            ' (1,0).
            DelCirPnt = (DisOne * DisOne - DisTwo * DisTwo + BasDis * BasDis) / (2.0 * BasDis)
            BaseX = PntOne.X + DeltaCirX * DelCirPnt / BasDis
            BaseY = PntOne.Y + DeltaCirY * DelCirPnt / BasDis
            AriCir = Math.Sqrt(DisOne * DisOne - DelCirPnt * DelCirPnt)
            ' Half the chord length is stepped out perpendicular to the centre line. In the
            ' example, AriCir = √3, which gives (1,√3) on the left of PntOne→PntTwo and (1,-√3) on
            ' the right. Tangent circles give the same point twice.
            CirWidX = -DeltaCirY * (AriCir / BasDis)
            CirWidY = DeltaCirX * (AriCir / BasDis)
            SolPt1 = New Point3d(BaseX + CirWidX, BaseY + CirWidY, 0.0)
            SolPt2 = New Point3d(BaseX - CirWidX, BaseY - CirWidY, 0.0)
            RetVal = True
        End If
        Return RetVal
    End Function
    ''' <summary>
    ''' Collinearity is tested by comparing azimuths from BegPnt within AngFuz degrees, then the
    ''' check point's plan distance must not exceed the segment length. Points behind BegPnt have an
    ''' azimuth 180 off and fail the first test.
    ''' </summary>
    Public Function PntIsOnLine(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal ChkPnt As Point3d, Optional ByVal AngFuz As Double = 0.01) As Boolean
        Dim RetVal As Boolean = False
        If FuzzEqual(Azimuth(BegPnt, EndPnt), Azimuth(BegPnt, ChkPnt), AngFuz) Then
            If Distance(BegPnt, ChkPnt) <= Distance(BegPnt, EndPnt) Then RetVal = True
        End If
        Return RetVal
    End Function
    ''' <summary>
    ''' Returns the point HorDis along the plan direction from BegPnt toward EndPnt, with elevation
    ''' interpolated linearly. For (0,0,10) to (10,0,20) with HorDis 4, the azimuth is 90, the point
    ''' is (4,0) and Z = 10 + 0.4·10 = 14. HorDis beyond the length extrapolates.
    ''' </summary>
    Public Function PntOnLine(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal HorDis As Double) As Point3d
        Dim CalPnt As Point3d
        Dim NewElv As Double
        If PntEqual(BegPnt, EndPnt, False) = False Then
            Dim AppAzi As Double = Azimuth(BegPnt, EndPnt)
            Dim SlpDis As Double = Distance(BegPnt, EndPnt)
            CalPnt = PntPolar(BegPnt, AppAzi, HorDis)
            Dim FulDis As Double = Distance(BegPnt, EndPnt)
            NewElv = BegPnt.Z + HorDis / FulDis * (EndPnt.Z - BegPnt.Z)
            CalPnt = New Point3d(CalPnt.X, CalPnt.Y, NewElv)
            Return CalPnt
        Else
            ' Points coincident in plan have no direction, so HorDis is applied to Z instead,
            ' upward when EndPnt is higher and otherwise downward.
            Return New Point3d(BegPnt.X, BegPnt.Y, BegPnt.Z + If(EndPnt.Z > BegPnt.Z, HorDis, -HorDis))
        End If
    End Function
    ''' <summary>
    ''' Azimuth in degrees: sine drives X and cosine drives Y, so an azimuth of 90 with a distance
    ''' of 5 moves 5 units toward +X. Double.MinValue marks an omitted SetElv and keeps BegPnt's Z.
    ''' </summary>
    Public Function PntPolar(ByVal BegPnt As Point3d, ByVal UseAzi As Double, ByVal UseDis As Double, Optional ByVal SetElv As Double = Double.MinValue) As Point3d
        Dim CalY As Double = BegPnt.Y + UseDis * Math.Cos(UseAzi * (Math.PI / 180))
        Dim CalX As Double = BegPnt.X + UseDis * Math.Sin(UseAzi * (Math.PI / 180))
        Dim SetUsg As Double = If(SetElv > Double.MinValue, SetElv, BegPnt.Z)
        Return New Point3d(CalX, CalY, SetUsg)
    End Function
    ''' <summary>
    ''' Foot of the perpendicular from PrjPnt onto the line through BegPnt and EndPnt. For
    ''' (0,0)-(10,0) and PrjPnt (3,4), U = -40/100 = -0.4, which gives X = 3 and Y = 4 - 4 = 0.
    ''' Coincident Beg and End points make the denominator zero.
    ''' </summary>
    Public Function PntPerpendicular(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal PrjPnt As Point3d) As Point3d
        Dim U As Double = ((EndPnt.Y - BegPnt.Y) * (PrjPnt.X - BegPnt.X) - (EndPnt.X - BegPnt.X) * (PrjPnt.Y - BegPnt.Y)) / ((EndPnt.Y - BegPnt.Y) ^ 2 + (EndPnt.X - BegPnt.X) ^ 2)
        Dim X As Double = PrjPnt.X - U * (EndPnt.Y - BegPnt.Y)
        Dim Y As Double = PrjPnt.Y + U * (EndPnt.X - BegPnt.X)
        Dim PrjDis As Double = Distance(BegPnt, New Point3d(X, Y, 0.0))
        Dim BasDis As Double = Distance(BegPnt, EndPnt)
        ' Elevation is interpolated by the ratio of the unsigned plan distance from BegPnt to the
        ' segment length. With Z running from 0 to 10, the foot (3,0) gets Z = 3.
        Dim NewEle As Double = BegPnt.Z + PrjDis / BasDis * (EndPnt.Z - BegPnt.Z)
        PntPerpendicular = New Point3d(X, Y, NewEle)
    End Function
    ''' <summary>
    ''' Intersects the line through RayPt1 and RayPt2 with the plane of a triangle, and puts the
    ''' plane hit in RetPnt. It returns 0 when the line is parallel to the plane or fails the
    ''' in-triangle angle test. It returns 1 when the hit is judged inside the triangle, and 2 when
    ''' it is outside and beyond the ray ends.
    ''' </summary>
    Public Function RayPlaneIntersect(ByVal RayPt1 As Point3d, ByVal RayPt2 As Point3d, ByVal TriPt1 As Point3d, ByVal TriPt2 As Point3d, ByVal TriPt3 As Point3d, ByRef RetPnt As Point3d) As Integer
        Dim RetVal As Integer = 0
        ' Cross product (TriPt2 - TriPt1) × (TriPt3 - TriPt1), the plane normal; the vertex order
        ' sets its direction.
        Dim TriNctX As Double = (TriPt2.Y - TriPt1.Y) * (TriPt3.Z - TriPt1.Z) - (TriPt2.Z - TriPt1.Z) * (TriPt3.Y - TriPt1.Y)
        Dim TriNctY As Double = (TriPt2.Z - TriPt1.Z) * (TriPt3.X - TriPt1.X) - (TriPt2.X - TriPt1.X) * (TriPt3.Z - TriPt1.Z)
        Dim TriNctZ As Double = (TriPt2.X - TriPt1.X) * (TriPt3.Y - TriPt1.Y) - (TriPt2.Y - TriPt1.Y) * (TriPt3.X - TriPt1.X)
        Dim TriNorm As New Point3d(TriNctX, TriNctY, TriNctZ)
        SupExtPoint3d.Normalize(TriNorm)
        'Check ray vs plane
        Dim DotSegNx As Double = TriNorm.X * (RayPt2.X - RayPt1.X) + TriNorm.Y * (RayPt2.Y - RayPt1.Y) + TriNorm.Z * (RayPt2.Z - RayPt1.Z)
        Dim DotPn1x As Double
        Dim DotPn0x As Double
        Dim Ua As Double
        If Math.Abs(DotSegNx) > 0.0 Then          'Ray is not parallel to the plane
            ' DotPn1x is the plane constant -n·TriPt1. Ua = -(d + n·RayPt1) / (n·dir) is the
            ' fraction along RayPt1→RayPt2 where the plane is met.
            DotPn1x = -TriNorm.X * TriPt1.X - TriNorm.Y * TriPt1.Y - TriNorm.Z * TriPt1.Z
            DotPn0x = -(DotPn1x + TriNorm.X * RayPt1.X + TriNorm.Y * RayPt1.Y + TriNorm.Z * RayPt1.Z)
            Ua = DotPn0x / DotSegNx

            'Find projected ray point and see if on side of triangle
            Dim IntX As Double = RayPt1.X + Ua * (RayPt2.X - RayPt1.X)
            Dim IntY As Double = RayPt1.Y + Ua * (RayPt2.Y - RayPt1.Y)
            Dim IntZ As Double = RayPt1.Z + Ua * (RayPt2.Z - RayPt1.Z)
            RetPnt = New Point3d(IntX, IntY, IntZ)
            ' A hit beyond either ray end is classified by which side of each edge it falls on.
            ' Matching sides on all three edges, or lying on any edge line, counts as inside (1);
            ' otherwise the result is 2.
            If Ua < 0.0 Or Ua > 1.0 Then
                Dim InOrOut As Boolean = False
                Dim WhichSide(2) As Integer
                WhichSide(0) = SupExtPoint3d.WhichSide(RetPnt, TriPt1, TriPt2)
                WhichSide(1) = SupExtPoint3d.WhichSide(RetPnt, TriPt2, TriPt3)
                WhichSide(2) = SupExtPoint3d.WhichSide(RetPnt, TriPt3, TriPt1)
                If WhichSide(1).Equals(WhichSide(0)) AndAlso WhichSide(2).Equals(WhichSide(0)) Then
                    InOrOut = True
                ElseIf WhichSide(0).Equals(0) OrElse WhichSide(1).Equals(0) OrElse WhichSide(2).Equals(0) Then
                    InOrOut = True
                End If
                RetVal = If(InOrOut, 1, 2)
            Else
                'Can't be sure we meet so check angles
                Dim PnVec1 As New Point3d(TriPt1.X - IntX, TriPt1.Y - IntY, TriPt1.Z - IntZ)
                SupExtPoint3d.Normalize(PnVec1)
                Dim PnVec2 As New Point3d(TriPt2.X - IntX, TriPt2.Y - IntY, TriPt2.Z - IntZ)
                SupExtPoint3d.Normalize(PnVec2)
                Dim PnVec3 As New Point3d(TriPt3.X - IntX, TriPt3.Y - IntY, TriPt3.Z - IntZ)
                SupExtPoint3d.Normalize(PnVec3)
                Dim DotP1P2 As Double = PnVec1.X * PnVec2.X + PnVec1.Y * PnVec2.Y + PnVec1.Z * PnVec2.Z
                Dim DotP2P3 As Double = PnVec2.X * PnVec3.X + PnVec2.Y * PnVec3.Y + PnVec2.Z * PnVec3.Z
                Dim DotP3P1 As Double = PnVec3.X * PnVec1.X + PnVec3.Y * PnVec1.Y + PnVec3.Z * PnVec1.Z
                ' For a point inside the triangle in its plane, the angles between the vectors to
                ' the three vertices add up to 360 degrees; outside, they add up to less. The 1e-8
                ' degree tolerance therefore demands near-exact arithmetic.
                Dim AngSum As Double = (ArcCosine(DotP1P2) + ArcCosine(DotP2P3) + ArcCosine(DotP3P1)) * (180.0 / Math.PI)
                If Math.Abs(AngSum - 360.0) > 0.00000001 Then
                    RetVal = 0
                Else
                    RetVal = 1
                End If
            End If
        End If

        Return RetVal
    End Function
    ''' <summary>
    ''' True when both values are negative, both positive or both zero. A zero ValTwo also matches
    ''' either sign of ValOne, but a zero ValOne matches only a zero ValTwo, so (-1, 0) gives True
    ''' while (0, -1) gives False.
    ''' </summary>
    Public Function SignCompare(ByVal ValOne As Double, ByVal ValTwo As Double) As Boolean
        Dim ValRet As Boolean = False

        If ValOne < 0 And ValTwo <= 0 Then
            ValRet = True
        ElseIf ValOne > 0 And ValTwo >= 0 Then
            ValRet = True
        ElseIf ValOne = 0 And ValTwo = 0 Then
            ValRet = True
        End If

        Return ValRet
    End Function

End Module

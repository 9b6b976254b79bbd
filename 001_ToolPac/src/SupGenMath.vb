Option Explicit On

Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Module SupGenMath

    ''' <summary>Calculates the angle between the hub point and angle point one to angle point two</summary>
    ''' <param name="HubPnt">Hub point, the beginning and ending angle point</param>
    ''' <param name="AngPt1">Angle point one, the curve or angle starts from this point</param>
    ''' <param name="AngPt2">Angle point two, the curve or angle ends at this point</param>
    ''' <param name="ClkWis">When set to TRUE the calculation is clockwise, counterclockwise when set to false</param>
    ''' <returns>The angle between the two angle points where the hub point is the pivot point</returns>
    Public Function Angle3P(ByVal HubPnt As Point3d, ByVal AngPt1 As Point3d, ByVal AngPt2 As Point3d, ByVal ClkWis As Boolean) As Double

        ' Azimuths grow clockwise from north, and the result is 0 to under 360. Example: from 350
        ' to 10 gives 20 clockwise and 340 counterclockwise.
        Dim AziPnt1 As Double, AziPnt2 As Double, TmpAng As Double

        'Find the entire azimuth of the curve
        AziPnt1 = Azimuth(HubPnt, AngPt1)
        AziPnt2 = Azimuth(HubPnt, AngPt2)

        'Find the delta angle of the Azimuth
        If ClkWis = True Then
            If AziPnt2 < AziPnt1 Then
                AziPnt2 += 360.0#
            End If
            TmpAng = AziPnt2 - AziPnt1
        Else
            If AziPnt2 > AziPnt1 Then
                AziPnt1 += 360.0#
            End If
            TmpAng = AziPnt1 - AziPnt2
        End If

        Return TmpAng

    End Function

    ''' <summary>Calculates the inner angle at the hub point between angle point one and angle point two</summary>
    ''' <param name="HubPnt">Hub point, the pivot point of the angle</param>
    ''' <param name="AngPt1">Angle point one</param>
    ''' <param name="AngPt2">Angle point two</param>
    ''' <returns>The inner angle (Degrees)</returns>
    Public Function AngleInt(ByVal HubPnt As Point3d, ByVal AngPt1 As Point3d, ByVal AngPt2 As Point3d) As Double

        ' The result is 0 to 180 degrees, measured in plan. Example: hub (0,0) with (3,0) and
        ' (0,4) gives sides 3, 4 and 5, a cosine of 0 and so 90 degrees.
        Dim TmpAng As Double
        Dim HubFor As Double
        Dim BakFor As Double
        Dim HubBak As Double

        'Lengths of the three sides of the triangle
        HubFor = Distance(HubPnt, AngPt2, False)
        BakFor = Distance(AngPt1, AngPt2, False)
        HubBak = Distance(HubPnt, AngPt1, False)

        'Law of cosines
        TmpAng = ArcCosine((BakFor ^ 2.0# - HubFor ^ 2.0# - HubBak ^ 2.0#) / (-2.0# * HubFor * HubBak))

        Return ToDegrees(TmpAng)

    End Function

    ''' <summary>Calculates the math angle from the begin point to the end point</summary>
    ''' <param name="BegPnt">Start point</param>
    ''' <param name="EndPnt">End point</param>
    ''' <returns>The math angle (Radians)</returns>
    Public Function AngleMath(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Double

        ' Radians counterclockwise from +X, 0 to under 2π. Atan spans only -π/2 to π/2, so
        ' leftward directions add π and negative rightward ones add 2π: (0,0) to (-1,-1) gives
        ' 5π/4. Equal points give 3π/2.
        Dim MthAng As Double

        If BegPnt.X = EndPnt.X Then
            If BegPnt.Y < EndPnt.Y Then
                MthAng = Math.PI / 2.0#
            Else
                MthAng = 3 * Math.PI / 2.0#
            End If
        Else
            MthAng = Math.Atan((EndPnt.Y - BegPnt.Y) / (EndPnt.X - BegPnt.X))
            If BegPnt.X > EndPnt.X Then
                MthAng = Math.PI + MthAng
            ElseIf MthAng < 0.0# Then
                MthAng = 2 * Math.PI + MthAng
            End If
        End If

        Return MthAng

    End Function

    ''' <summary>Calculates the math angle from the first coordinate to the second coordinate</summary>
    ''' <param name="X1">Start X</param>
    ''' <param name="Y1">Start Y</param>
    ''' <param name="X2">End X</param>
    ''' <param name="Y2">End Y</param>
    ''' <returns>The math angle (Radians)</returns>
    Public Function AngleMath(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Double

        ' Same rules as the Point3d overload.
        Dim MthAng As Double = 0.0#

        If X1 = X2 Then
            If Y1 < Y2 Then
                MthAng = Math.PI / 2.0#
            Else
                MthAng = 3 * Math.PI / 2.0#
            End If
        Else
            MthAng = Math.Atan((Y2 - Y1) / (X2 - X1))
            If X1 > X2 Then
                MthAng = Math.PI + MthAng
            ElseIf MthAng < 0.0# Then
                MthAng = 2 * Math.PI + MthAng
            End If
        End If

        Return MthAng

    End Function

    ''' <summary>Mathematical arc-cosine</summary>
    ''' <returns>The cosine angle between two known sides</returns>
    Public Function ArcCosine(ByVal InVal As Double) As Double

        ' Uses acos(x) = π/2 - atan(x / sqrt(1 - x²)), with 2 * Atan(1) = π/2. The square root is
        ' zero at ±1, so values FuzzEqual matches to ±1 are moved just inside. Other inputs
        ' outside -1..1 give NaN.
        If FuzzEqual(InVal, 1.0#, 0.00000001) = True Then
            InVal = 0.999999999999999
        ElseIf FuzzEqual(InVal, -1.0#, 0.00000001) = True Then
            InVal = -0.999999999999999
        End If

        Return Math.Atan(-InVal / Math.Sqrt(-InVal * InVal + 1.0#)) + 2.0# * Math.Atan(1.0#)

    End Function

    ''' <summary>Mathematical arc-sine</summary>
    ''' <returns>The mathematical arc sighn</returns>
    Public Function ArcSin(ByVal InVal As Double) As Double

        ' At |x| = 1 the divisor is zero, so that case returns π/2 with the sign of x without dividing.
        Dim SinVal As Double = Math.Sqrt(-InVal * InVal + 1.0#)

        If Math.Abs(SinVal) <> 0.0# Then
            Return Math.Atan(InVal / SinVal)
        Else
            Return Math.Sign(InVal) * Math.PI / 2.0#
        End If

    End Function

    ''' <summary>Takes two points and calculates the azimuth or bearing from Point 1 to Point 2</summary>
    ''' <param name="Point1"> Start point</param>
    ''' <param name="Point2"> End point</param>
    ''' <returns>The azimuth between the two Points (Degrees)</returns>
    Public Function Azimuth(ByVal Point1 As Point3d, ByVal Point2 As Point3d) As Double

        ' Degrees clockwise from north (+Y), 0 to under 360; GenMath.DPi is 180/π. Example: to
        ' (1,1) gives 45, and to (-1,1) gives 135 + 180 = 315. Coincident points give 0.
        Dim Azimth As Double = 0.0#
        Dim HorDis As Double
        Dim VerDis As Double

        HorDis = Point2.X - Point1.X
        VerDis = Point2.Y - Point1.Y

        If VerDis <> 0.0# And HorDis <> 0.0# Then
            Azimth = 90.0# - Math.Atan(VerDis / HorDis) * GenMath.DPi
            If HorDis < 0.0# Then
                Azimth = Azimth + 180.0#
            End If
        ElseIf VerDis > 0.0# And HorDis = 0.0# Then
            Azimth = 0.0#
        ElseIf VerDis < 0.0# And HorDis = 0.0# Then
            Azimth = 180.0#
        ElseIf VerDis = 0.0# And HorDis < 0.0# Then
            Azimth = 270.0#
        ElseIf VerDis = 0.0# And HorDis > 0.0# Then
            Azimth = 90.0#
        End If

        Return Azimth

    End Function

    ''' <returns>Converts an azimuth into a math angle</returns>
    Public Function Azimuth2Math(ByVal OrgAzi As Double) As Double

        ' Only one 360 is removed, so inputs above 720 or below 0 match no branch and return 0.
        ' Example: 135 gives 2π - 45° = 7π/4.
        Dim MthAng As Double

        If OrgAzi > 360.0# Then
            OrgAzi = OrgAzi - 360.0#
        End If

        If OrgAzi = 0.0# Then
            MthAng = Math.PI / 2.0#
        ElseIf OrgAzi > 0.0# And OrgAzi < 90.0# Then
            MthAng = Math.PI / 2.0# - Deg2Rad(OrgAzi)
        ElseIf OrgAzi = 90.0# Then
            MthAng = 0.0#
        ElseIf OrgAzi > 90.0# And OrgAzi < 180.0# Then
            MthAng = 2 * Math.PI - Deg2Rad(OrgAzi - 90.0#)
        ElseIf OrgAzi = 180.0# Then
            MthAng = 3 * Math.PI / 2.0#
        ElseIf OrgAzi > 180.0# And OrgAzi < 270.0# Then
            MthAng = Math.PI + Deg2Rad(270.0# - OrgAzi)
        ElseIf OrgAzi = 270.0# Then
            MthAng = Math.PI
        ElseIf OrgAzi > 270.0# And OrgAzi < 360.0# Then
            MthAng = Math.PI - Deg2Rad(OrgAzi - 270.0#)
        ElseIf OrgAzi = 360.0# Then
            MthAng = Math.PI / 2.0#
        End If

        Return MthAng

    End Function

    ''' <returns>Takes a value that is outside of 0-360 and converts that into a 0-360 degrees within range</returns>
    Public Function AzimuthNormal(ByVal ChkVal As Double) As Double

        ' 360 stays 360 and 720 becomes 360. Negatives get one shift only: -30 gives 330, but -400
        ' gives -40.
        If ChkVal > 0.0# Then
            Do Until ChkVal <= 360.0#
                ChkVal = ChkVal - 360.0#
            Loop
        ElseIf ChkVal < 0.0# Then
            ChkVal = 360.0# - Math.Abs(ChkVal)
        End If

        Return ChkVal

    End Function

    ''' <summary>Takes in north azimuth gives back south azimuth and vice versa </summary>
    ''' <returns>Normal bearing to inverse bearing</returns>
    Public Function AzimuthSouth(ByVal NorAzi As Double) As Double

        ' Input from 0 to under 360 gives a result from 0 to under 360; 200 gives 20.
        Dim SouAzi As Double

        SouAzi = NorAzi + 180.0#

        If SouAzi >= 360.0# Then
            SouAzi = SouAzi - 360.0#
        End If

        Return SouAzi

    End Function

    ''' <summary>Returns the mid azimuth of the current curve</summary>
    ''' <param name="HubPnt">Center Point</param>
    ''' <param name="BakPnt">Back Point</param>
    ''' <param name="ForPnt">Forward Point</param>
    ''' <param name="ClkWis">Clockwise angle from the back point to the forward point</param>
    ''' <returns>Mid azimuth for an object</returns>
    Public Function AzimuthMiddle(ByVal HubPnt As Point3d,
                                  ByVal BakPnt As Point3d,
                                  ByVal ForPnt As Point3d,
                                  ByVal ClkWis As Boolean) As Double

        ' The angle is taken in the direction opposite to ClkWis. Example with BakAzi 10 and
        ' ForAzi 100: ClkWis True gives ChkAng2 270 and starts from ForAzi; False gives 90 and
        ' starts from BakAzi.
        Dim TmpMdl As Double = -1.0#
        Dim BakAzi As Double
        Dim ForAzi As Double
        Dim ChkAng2 As Double

        BakAzi = ToolPac.Azimuth(HubPnt, BakPnt)
        ForAzi = ToolPac.Azimuth(HubPnt, ForPnt)

        ChkAng2 = Angle3P(HubPnt, BakPnt, ForPnt, Not ClkWis)

        If ClkWis = True Then
            TmpMdl = AzimuthNormal(SupGenDouble.Add(ForAzi, SupGenDouble.DivideBy(ChkAng2, 2.0#)))
        Else
            TmpMdl = AzimuthNormal(SupGenDouble.Add(BakAzi, SupGenDouble.DivideBy(ChkAng2, 2.0#)))
        End If

        Return TmpMdl

    End Function

    ''' <returns>Calculates a bulge of obtuse angles using an angle or Cartesian (Radians)</returns>
    Public Function BulgeFromAngles(ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal ClkWis As Boolean) As Double

        ' The bulge is the tan of a quarter of the swept angle. 8 * Atan(1) is 2π, removed so the
        ' counterclockwise sweep stays positive. Example: start 3π/2, end π/2 sweeps π, bulge 1, a
        ' half circle. Clockwise negates it.
        Dim RelAng As Double
        Dim TmpBul As Double = 0.0#

        If StartAngle > EndAngle Then
            RelAng = StartAngle - 8.0# * Math.Atan(1.0#)
        Else
            RelAng = StartAngle
        End If
        TmpBul = Math.Tan((EndAngle - RelAng) / 4.0#)

        If ClkWis = True Then TmpBul = -TmpBul

        Return TmpBul

    End Function

    ''' <summary>Converts Degrees to radians</summary>
    ''' <returns>Returns a value in radians</returns>
    Public Function Deg2Rad(ByVal InVal As Double) As Double

        If InVal = 0.0# Then
            Return 0.0#
        Else
            Return Math.PI * (InVal / 180.0#)
        End If

    End Function

    ''' <summary>Takes two 3D points and figures out the distance from point1 to point2</summary>
    ''' <param name="Point1"> The line starting point</param>
    ''' <param name="Point2"> The line end point</param>
    Public Function Distance(ByVal Point1 As Point3d, ByVal Point2 As Point3d, Optional Use3D As Boolean = False) As Double

        ' A Boolean third argument picks this overload; a numeric one picks the bulge overload.
        Dim DifXxx As Double
        Dim DifYyy As Double
        Dim DifZzz As Double

        DifXxx = Point2.X - Point1.X
        DifYyy = Point2.Y - Point1.Y

        If Use3D = False Then
            Return Math.Sqrt(DifYyy * DifYyy + DifXxx * DifXxx)
        Else
            DifZzz = Point2.Z - Point1.Z
            Return Math.Sqrt(DifYyy * DifYyy + DifXxx * DifXxx + DifZzz * DifZzz)
        End If

    End Function

    ''' <summary>Distance from point one to point two given that the two points are part of the arc</summary>
    ''' <param name="Point1">Beginning point on the Bulged Arc</param>
    ''' <param name="Point2">Ending, Bulged Arc</param>
    ''' <param name="BulFac">Bulge Factor</param>
    ''' <returns>Returns the weighted distance between two points on an arc</returns>
    Public Function Distance(ByVal Point1 As Point3d, ByVal Point2 As Point3d, ByVal BulFac As Double) As Double

        ' With bulge b, the swept angle is 4 * atan|b| and the radius is half the chord over
        ' sin(angle / 2). Example: chord 2, bulge 1 gives angle π, radius 1, length π. The bulge
        ' sign and Z are ignored.
        Dim DifXxx As Double
        Dim DifYyy As Double
        Dim OutDis As Double
        Dim ArcDis As Double
        Dim MidAng As Double

        DifXxx = Point2.X - Point1.X
        DifYyy = Point2.Y - Point1.Y

        OutDis = Math.Sqrt((DifYyy * DifYyy) + (DifXxx * DifXxx))

        If BulFac <> 0.0# Then

            MidAng = (Math.Atan(Math.Abs(BulFac)) * 4.0#)
            ArcDis = Math.Abs(((OutDis * 0.5) / Math.Sin(Math.Atan(Math.Abs(BulFac)) * 2.0#)))
            OutDis = Math.Abs((MidAng * ArcDis))

        End If

        Return OutDis

    End Function

    ''' <summary>Takes in 3D points and derives the grade percent</summary>
    ''' <returns>Returns the percent grade between two points</returns>
    Public Function GradePerc(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Double

        ' Example: a rise of 1 over 50 plan units gives 2. Points stacked in plan return 0.
        Dim VerDif As Double
        Dim HorDis As Double
        Dim TmpGrd As Double = 0.0#

        VerDif = EndPnt.Z - BegPnt.Z
        HorDis = Distance(BegPnt, EndPnt)
        If HorDis <> 0.0 Then TmpGrd = VerDif / HorDis * 100.0#

        Return TmpGrd

    End Function

    ''' <summary>Takes in radians and gives back azimuths</summary>
    Public Function Math2Azimuth(ByVal MthAng As Double) As Double

        ' One 2π is added to negatives, so values outside -2π to 2π match no branch and return 0.
        ' Example: 3π/4 gives 360 - (135 - 90) = 315.
        If MthAng < 0.0# Then MthAng = (2 * Math.PI) + MthAng

        If MthAng = 0.0# Then
            Return 90.0#
        ElseIf (MthAng > 0.0# And MthAng < Math.PI / 2.0#) = True Then
            Return 90.0# - Rad2Deg(MthAng)
        ElseIf MthAng = Math.PI / 2.0# Then
            Return 0.0#
        ElseIf (MthAng > Math.PI / 2.0# And MthAng < Math.PI) = True Then
            Return 360.0# - (Rad2Deg(MthAng) - 90.0#)
        ElseIf MthAng = Math.PI Then
            Return 270.0#
        ElseIf (MthAng > Math.PI And MthAng < Math.PI * 1.5) = True Then
            Return 270.0# - (Rad2Deg(MthAng) - 180.0#)
        ElseIf MthAng = Math.PI * 1.5 Then
            Return 180.0#
        ElseIf (MthAng > Math.PI * 1.5 And MthAng < Math.PI * 2.0#) = True Then
            Return 180.0# - (Rad2Deg(MthAng) - 270.0#)
        ElseIf MthAng = Math.PI * 2.0# Then
            Return 90.0#
        End If

    End Function

    ''' <summary>Takes two points and determines if they are equal</summary>
    ''' <param name="ChkPt1">Point to check against another point</param>
    ''' <param name="ChkPt2">Point to check up against other point</param>
    ''' <param name="ErrDis">Fuzz value </param>
    Public Function PntEqual(ByVal ChkPt1 As Point3d,
                             ByVal ChkPt2 As Point3d,
                             ByVal ConElv As Boolean,
                             Optional ByVal ErrDis As Double = 0.00000001) As Boolean

        'Check to see that the elevation is considered when finding if points are equal
        If Math.Abs(ChkPt1.X - ChkPt2.X) < ErrDis Then
            ' Each axis must differ by strictly less than ErrDis, so this is a box test rather
            ' than a radial distance.
            If Math.Abs(ChkPt1.Y - ChkPt2.Y) < ErrDis Then
                If ConElv = True Then
                    If Math.Abs(ChkPt1.Z - ChkPt2.Z) < ErrDis Then
                        Return True
                    End If
                Else
                    Return True
                End If
            End If
        End If

        Return False

    End Function

    Public Function PntInPoly(ByVal ChkPnt As Point3d,
                              ByVal BndExt As Extents3d,
                              ByVal PntLst As List(Of Point3d),
                              Optional ByVal CntEdg As Boolean = False) As Boolean

        ' Ray casting: a horizontal ray runs from ChkPnt to 10 units past the right edge of
        ' BndExt, and an odd count of crossings means inside. Points outside BndExt return False
        ' at once.
        Dim InrCnt As UInteger
        Dim LinInt As UInteger
        Dim EndPnt As Point3d
        Dim PntInt As Point3d
        Dim WrkLst As List(Of Point3d)

        'Boundary Set
        EndPnt = New Point3d(0.0, 0.0, 0.0)
        PntInt = New Point3d(0.0, 0.0, 0.0)
        WrkLst = New List(Of Point3d)

        PntInPoly = False

        'First check to see if the point is even within the Extent
        If SupExtExtents3d.Encloses(BndExt, ChkPnt, True) = True Then
            'Make a copy of the boundary list
            WrkLst.AddRange(PntLst)
            WrkLst = SupExtPoint3d.Closed(WrkLst, True, 0.00000001)

            EndPnt = New Point3d(BndExt.MaxPoint.X + 10.0, ChkPnt.Y, 0.0)
            'Run it through the boundary
            For Cnt1 As UInteger = 0 To WrkLst.Count - 2
                LinInt = PntIntDirDir(ChkPnt, EndPnt, WrkLst(Cnt1), WrkLst(Cnt1 + 1), PntInt)
                ' A vertex hit (3 or 4) counts only when the edge's other end lies above the ray,
                ' so a crossing vertex counts once and a touching vertex evenly.
                If LinInt = 1 Or (LinInt = 3 AndAlso WrkLst(Cnt1 + 1).Y > ChkPnt.Y) Or (LinInt = 4 AndAlso WrkLst(Cnt1).Y > ChkPnt.Y) Then
                    InrCnt += 1
                End If
            Next

            'With the total number of intersection we can determine inside and outside
            If (InrCnt Mod 2) = 1 Then
                'The point should be inside the boundary
                PntInPoly = True
            ElseIf CntEdg = True Then
                'Point might lie on the vertex of Boundary
                For Each EntPnt As Point3d In WrkLst
                    If PntEqual(ChkPnt, EntPnt, False) = True Then
                        PntInPoly = True
                        Exit For
                    End If
                Next

                If PntInPoly = False Then
                    'Point might lie on the line of Boundary
                    For Cnt2 As UInteger = 0 To WrkLst.Count - 2
                        If PntIsOnLine(WrkLst(Cnt2), WrkLst(Cnt2 + 1), ChkPnt) = True Then
                            PntInPoly = True
                            Exit For
                        End If
                    Next
                End If

            End If

        End If

    End Function

    ''' <summary>
    ''' Intersects two 2D segments, BasPt1-PrjPt1 and BasPt2-PrjPt2, using parameters Ua along the
    ''' first and Ub along the second. Returns 0 when the segments are parallel or collinear, 1 for
    ''' a crossing inside both, 2 for no crossing, 3 at BasPt2 and 4 at PrjPt2. A touch at BasPt1 or
    ''' PrjPt1 (Ua of exactly 0 or 1) also returns 0.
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
        If BotVal <> 0.0 Then    ' Lines are not parallel
            Dim Ua As Double = UaTop / BotVal
            Dim Ub As Double = UbTop / BotVal
            Dim IntX As Double = X0 + Ua * (X1 - X0)
            Dim IntY As Double = Y0 + Ua * (Y1 - Y0)
            ' RetPnt is set whenever the lines are not parallel, even when the result is 2. On
            ' parallel lines it is left as the caller passed it.
            RetPnt = New Point3d(IntX, IntY, 0.0)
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
    ''' Circle-circle intersection. DelCirPnt is the distance from PntOne to the chord along the
    ''' line of centres, and AriCir is the half-chord. Example: centres (0,0) and (4,0) with radii 5
    ''' and 3 give DelCirPnt 4, AriCir 3, and solutions (4,3) and (4,-3). SolPt1 lies to the left of
    ''' PntOne-&gt;PntTwo.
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
            DelCirPnt = (DisOne * DisOne - DisTwo * DisTwo + BasDis * BasDis) / (2.0 * BasDis)
            BaseX = PntOne.X + DeltaCirX * DelCirPnt / BasDis
            BaseY = PntOne.Y + DeltaCirY * DelCirPnt / BasDis
            AriCir = Math.Sqrt(DisOne * DisOne - DelCirPnt * DelCirPnt)
            CirWidX = -DeltaCirY * (AriCir / BasDis)
            CirWidY = DeltaCirX * (AriCir / BasDis)
            SolPt1 = New Point3d(BaseX + CirWidX, BaseY + CirWidY, 0.0)
            SolPt2 = New Point3d(BaseX - CirWidX, BaseY - CirWidY, 0.0)
            RetVal = True
        End If
        Return RetVal
    End Function

    ''' <returns>Takes two points on a line and a point to check if it is on the line by checking Azimuths </returns>
    Public Function PntIsOnLine(ByVal BegPnt As Point3d,
                                ByVal EndPnt As Point3d,
                                ByVal ChkPnt As Point3d,
                                Optional ByVal AngFuz As Double = 0.01) As Boolean

        ' AngFuz is in degrees, so the sideways allowance grows with distance from BegPnt. Points
        ' behind BegPnt differ by 180 degrees, and points past EndPnt fail the length test.
        Dim RetVal As Boolean = False

        'Check to see if the azimuth and current length is less than or equal to
        If FuzzEqual(Azimuth(BegPnt, EndPnt), Azimuth(BegPnt, ChkPnt), AngFuz) = True Then
            'Check to make sure the distance to the new point is less
            If Distance(BegPnt, ChkPnt) <= Distance(BegPnt, EndPnt) Then
                RetVal = True
            End If
        End If

        Return RetVal

    End Function

    ''' <summary>Returns a point along a line by finding the ratio and distance from a starting point</summary>
    ''' <param name="BegPnt">The line start point where  measurement begins</param>
    ''' <param name="EndPnt">The end of the line in which measuring ends</param>
    ''' <param name="HorDis">Horizontal distance only from the point in the above XY-plane</param>
    ''' <returns>Point of the current segment and current Horizontal distance</returns>
    Public Function PntOnLine(ByVal BegPnt As Point3d,
                              ByVal EndPnt As Point3d,
                              ByVal HorDis As Double) As Point3d

        ' HorDis is measured in plan and Z follows the slope, extrapolating past the line end.
        ' Example: Z 10 to 20 over 50 units with HorDis 25 gives Z 15.
        Dim PolAzi As Double
        Dim LinLen As Double
        Dim RatDis As Double
        Dim BndPnt As Point3d
        Dim OutPnt As Point3d
        Dim PntDis As Double

        'Check to see if the distance between the two points is zero
        If PntEqual(BegPnt, EndPnt, False) = False Then
            'Calculate the current azimuth of the line
            PolAzi = Azimuth(BegPnt, EndPnt)
            'Determine the length of the curve
            LinLen = Distance(BegPnt, EndPnt)
            'Use the horizontal distance to find the corresponding XY-Point
            BndPnt = PntPolar(BegPnt, PolAzi, HorDis)
            'Figure out the actual length to the XY-Point
            PntDis = Distance(BegPnt, EndPnt)
            'Then determine the height of the point above the XY-Plane
            OutPnt = New Point3d(BndPnt.X,
                                 BndPnt.Y,
                                 BegPnt.Z + HorDis / PntDis * (EndPnt.Z - BegPnt.Z))
        Else
            ' When the points are stacked in plan, the point moves vertically by HorDis toward
            ' EndPnt's Z, and downward when both Z values are equal.
            OutPnt = New Point3d(BegPnt.X, BegPnt.Y, BegPnt.Z + IIf(EndPnt.Z > BegPnt.Z, HorDis, -HorDis))
        End If

        Return OutPnt

    End Function


    ''' <summary>Takes a point and draws a line with angle and distance to generate the "Polar" point</summary>
    ''' <param name="BegPnt">Start point</param>
    ''' <param name="UseAzi">Angle in degrees</param>
    ''' <param name="UseDis">Distance out</param>
    ''' <param name="SetElv">Elevation marker</param>
    ''' <returns>Polar Point3D</returns>
    Public Function PntPolar(ByVal BegPnt As Point3d,
                             ByVal UseAzi As Double,
                             ByVal UseDis As Double,
                             Optional ByVal SetElv As Double = Double.MinValue) As Point3d

        ' Azimuth is clockwise from north, so Y takes the cosine and X the sine; GenMath.EPi is
        ' π/180. Example: azimuth 90, distance 10 from the origin gives (10, 0). Double.MinValue
        ' means keep BegPnt.Z.
        Dim PolY As Double
        Dim PolX As Double
        Dim PolZ As Double

        'Convert degrees to radians
        PolY = BegPnt.Y + (UseDis * Math.Cos(UseAzi * GenMath.EPi))
        PolX = BegPnt.X + (UseDis * Math.Sin(UseAzi * GenMath.EPi))
        'This gives a choice of using the same elevation as BegPnt or a new elevation
        PolZ = IIf(SetElv > Double.MinValue, SetElv, BegPnt.Z)

        Return New Point3d(PolX, PolY, PolZ)

    End Function

    ''' <summary>Returns the closest point to an existing object from an external point, uses Z as well</summary>
    ''' <param name="BegPnt">First point on a line</param>
    ''' <param name="EndPnt">Second point on a line</param>
    ''' <param name="PrjPnt">External point</param>
    ''' <returns>New point that is perpendicular to the external point</returns>
    Public Function PntPerpendicular(ByVal BegPnt As Point3d,
                                     ByVal EndPnt As Point3d,
                                     ByVal PrjPnt As Point3d) As Point3d

        ' The foot lies on the unbounded line through BegPnt and EndPnt. Example: line
        ' (0,0)-(10,0), external (3,4): CalVal = -40 / 100 = -0.4, giving (3, 0). BegPnt and
        ' EndPnt equal in plan divide by zero.
        Dim CalVal As Double
        Dim PrjXxx As Double
        Dim PrjYyy As Double
        Dim PrjZzz As Double
        Dim VerDis As Double
        Dim HorDis As Double

        CalVal = (((EndPnt.Y - BegPnt.Y) * (PrjPnt.X - BegPnt.X)) - ((EndPnt.X - BegPnt.X) * (PrjPnt.Y - BegPnt.Y))) / (Math.Pow((EndPnt.Y - BegPnt.Y), 2) + Math.Pow((EndPnt.X - BegPnt.X), 2))
        PrjXxx = PrjPnt.X - (CalVal * (EndPnt.Y - BegPnt.Y))
        PrjYyy = PrjPnt.Y + (CalVal * (EndPnt.X - BegPnt.X))
        HorDis = Distance(BegPnt, New Point3d(PrjXxx, PrjYyy, 0.0#))
        VerDis = Distance(BegPnt, EndPnt)
        PrjZzz = BegPnt.Z + ((HorDis / VerDis) * (EndPnt.Z - BegPnt.Z))

        Return New Point3d(PrjXxx, PrjYyy, PrjZzz)

    End Function

    ''' <summary>
    ''' Intersects the line through RayPt1 and RayPt2 with the plane of the triangle. Returns 0 when
    ''' the ray is parallel to the plane or the angle test fails, 1 for a hit inside the triangle
    ''' and 2 for a point outside it. RetPnt is set whenever the ray is not parallel.
    ''' </summary>
    Public Function RayPlaneIntersect(ByVal RayPt1 As Point3d, ByVal RayPt2 As Point3d, ByVal TriPt1 As Point3d, ByVal TriPt2 As Point3d, ByVal TriPt3 As Point3d, ByRef RetPnt As Point3d) As Integer
        Dim RetVal As Integer = 0
        ' The normal is the cross product (TriPt2 - TriPt1) x (TriPt3 - TriPt1).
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
            ' The plane is n·p + d = 0 with d = -n·TriPt1. Ua is the fraction of RayPt1->RayPt2 at
            ' which the ray meets the plane.
            DotPn1x = -TriNorm.X * TriPt1.X - TriNorm.Y * TriPt1.Y - TriNorm.Z * TriPt1.Z
            DotPn0x = -(DotPn1x + TriNorm.X * RayPt1.X + TriNorm.Y * RayPt1.Y + TriNorm.Z * RayPt1.Z)
            Ua = DotPn0x / DotSegNx

            'Find projected ray point and see if on side of triangle
            Dim IntX As Double = RayPt1.X + Ua * (RayPt2.X - RayPt1.X)
            Dim IntY As Double = RayPt1.Y + Ua * (RayPt2.Y - RayPt1.Y)
            Dim IntZ As Double = RayPt1.Z + Ua * (RayPt2.Z - RayPt1.Z)
            RetPnt = New Point3d(IntX, IntY, IntZ)
            ' When Ua is outside 0..1, containment is decided by which side of each edge the point
            ' lies on. A zero from any edge test also counts as inside.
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
                ' A point inside the triangle sees the three vertices at angles that sum to 360
                ' degrees. The tolerance is 1e-8 degrees.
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

    ''' <summary>Takes the sign of two numbers and determines if they are both + or -</summary>
    ''' <param name="ValOne"> Number one to check for a sign and compare agains value two</param>
    ''' <param name="ValTwo">Number two to check for a sign and compare agains value one</param>
    ''' <returns>Boolean whether the two values are the sign</returns>
    Public Function SignCompare(ByVal ValOne As Double, ByVal ValTwo As Double) As Boolean

        ' Zero matches a sign only as the second value: (-1, 0) and (1, 0) give True, while (0,
        ' -1) and (0, 1) give False.
        SignCompare = False

        If ValOne < 0.0# And ValTwo <= 0.0# Then
            SignCompare = True
        ElseIf ValOne > 0.0 And ValTwo >= 0.0 Then
            SignCompare = True
        ElseIf ValOne = 0.0# And ValTwo = 0.0# Then
            SignCompare = True
        End If

    End Function

End Module

' Plane surveying geometry for AutoCAD points, working in two angle conventions: azimuths in
' degrees, measured clockwise from north (+Y), and math angles in radians, measured
' counterclockwise from east (+X). Azimuth and Distance are the building blocks. Angle3P,
' AzimuthMiddle, PntIsOnLine and PntOnLine are built on them, and PntPolar turns an azimuth and a
' distance back into a point. Azimuth2Math and Math2Azimuth convert between the two conventions.
' The second module supplies mesh file filter captions and maps a chosen export caption to an STL
' output code. Every member is a stateless function, so calls can come in any order.
Imports acMgd = Autodesk.AutoCAD.ApplicationServices.Application
Imports acApp = Autodesk.AutoCAD.ApplicationServices

Imports acCmp = Autodesk.AutoCAD.Colors
Imports acGm = Autodesk.AutoCAD.Geometry
Imports acInt = Autodesk.AutoCAD.Internal

Imports acDb = Autodesk.AutoCAD.DatabaseServices

Imports acWnd = Autodesk.AutoCAD.Windows

Public Module SupGenMath

#Region "Angles/Bearings"
    ''' <summary>
    ''' Sweeps from the AngPt1 azimuth to the AngPt2 azimuth in the requested direction, adding 360
    ''' once to wrap past north, so the result lies in [0, 360) degrees. For example, azimuths 350
    ''' and 10 give 20 clockwise (370 - 350) and 340 counterclockwise. Equal azimuths give 0.
    ''' </summary>
    Public Function Angle3P(ByVal HubPnt As acGm.Point3d, ByVal AngPt1 As acGm.Point3d, ByVal AngPt2 As acGm.Point3d, ByVal ClkWis As Boolean) As Double
        '~~~ Angle between two rays from a start point using azimuths. Specify if rotation is clockwise.
        Dim BegAzi As Double = SupGenMath.Azimuth(HubPnt, AngPt1)
        Dim EndAzi As Double = SupGenMath.Azimuth(HubPnt, AngPt2)
        Dim UseAng As Double
        If ClkWis Then
            If EndAzi < BegAzi Then EndAzi += 360
            UseAng = EndAzi - BegAzi
        Else
            If EndAzi > BegAzi Then BegAzi += 360
            UseAng = BegAzi - EndAzi
        End If
        Return UseAng
    End Function
    Public Function AngleInt(ByVal HubPnt As acGm.Point3d, ByVal AngPt1 As acGm.Point3d, ByVal AngPt2 As acGm.Point3d) As Double
        '~~~ Angle between three points.
        Dim UseAng As Double
        Dim SideP As Double = SupGenMath.Distance(HubPnt, AngPt2)
        Dim SideO As Double = SupGenMath.Distance(AngPt1, AngPt2)
        Dim SideA As Double = SupGenMath.Distance(HubPnt, AngPt1)
        ' Law of cosines for the angle at HubPnt, with SideO opposite it. For example, hub (0,0),
        ' AngPt1 (1,0) and AngPt2 (0,1) give (2 - 1 - 1) / -2 = 0, whose arc cosine is pi/2.
        ' Distances are horizontal only, so Z is ignored.
        UseAng = SupGenMath.ArcCosine((SideO ^ 2 - SideP ^ 2 - SideA ^ 2) / (-2 * SideP * SideA))
        Return SupGenDouble.ToDegrees(UseAng)
    End Function
    ''' <summary>
    ''' Returns radians counterclockwise from east in [0, 2*pi). Equal points fall into the vertical
    ''' branch and return 1.5*pi.
    ''' </summary>
    Public Function AngleMath(ByVal BegPnt As acGm.Point3d, ByVal EndPnt As acGm.Point3d) As Double

        '~~~ Bearing as an Angle from East - Easting using points.
        If BegPnt.X = EndPnt.X Then             '~~~ X - Constant.

            If BegPnt.Y < EndPnt.Y Then         '~~~ Value = 90 degrees.
                AngleMath = (Math.PI / 2)
            Else                                '~~~ Value = 270 degrees.
                AngleMath = (1.5 * Math.PI)
            End If

        Else                                    '~~~ Calculate angle.

            ' Atan only covers -pi/2..pi/2, so the quadrant is restored afterwards. From (0,0) to
            ' (-1,1): atan(-1) = -pi/4, plus pi = 3*pi/4. From (0,0) to (1,-1): -pi/4 plus 2*pi =
            ' 7*pi/4.
            AngleMath = Math.Atan((EndPnt.Y - BegPnt.Y) / (EndPnt.X - BegPnt.X))
            If BegPnt.X > EndPnt.X Then
                AngleMath += Math.PI    '~~~ 3rd and 4th Quadrants.
            ElseIf AngleMath < 0.0 Then
                AngleMath += (2 * Math.PI)  '~~~ 4th Quadrant so add 360 degrees.
            End If

        End If

    End Function
    ''' <summary>
    ''' Same arithmetic as the Point3d overload, but on raw coordinates.
    ''' </summary>
    Public Function AngleMath(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Double

        '~~~ Bearing as an Angle from East - Easting using points.
        AngleMath = 0
        If X1 = X2 Then             '~~~ X - Constant.

            If Y1 < Y2 Then         '~~~ Value = 90 degrees.
                AngleMath = (Math.PI / 2)
            Else                    '~~~ Value = 270 degrees.
                AngleMath = (1.5 * Math.PI)
            End If

        Else                        '~~~ Calculate angle.

            AngleMath = Math.Atan((Y2 - Y1) / (X2 - X1))
            If X1 > X2 Then
                AngleMath += Math.PI    '~~~ 3rd and 4th Quadrants.
            ElseIf AngleMath < 0.0 Then
                AngleMath += (2 * Math.PI)  '~~~ 4th Quadrant so add 360 degrees.
            End If

        End If

    End Function
    Public Function ArcCosine(ByVal InVal As Double) As Double

        '~~~ Cosine of an Angle
        If SupGenDouble.FuzzEqual(InVal, 1.0, 0.00000001) Then
            InVal = 0.999999999999999
        ElseIf SupGenDouble.FuzzEqual(InVal, -1.0, 0.00000001) Then
            InVal = -0.999999999999999
        End If
        ArcCosine = Math.Atan(-InVal / Math.Sqrt(-InVal * InVal + 1)) + 2 * Math.Atan(1)

    End Function
    Public Function ArcSin(ByVal InVal As Double) As Double

        '~~~ Sine of an Angle
        Dim UseVal As Double = Math.Sqrt(-InVal * InVal + 1)
        ' At x = +/-1 the root is zero, so the limit +/-pi/2 is returned instead of dividing. For
        ' example, x = 0.5 gives atan(0.5 / 0.866) = pi/6.
        If Math.Abs(UseVal) <> 0 Then
            ArcSin = Math.Atan(InVal / UseVal)
        Else
            ArcSin = Math.Sign(InVal) * (Math.PI / 2)
        End If
    End Function
    ''' <summary>
    ''' Returns degrees clockwise from north in [0, 360), using horizontal differences only.
    ''' Coincident points match no branch and keep the initial 0.
    ''' </summary>
    Public Function Azimuth(ByVal Point1 As acGm.Point3d, ByVal Point2 As acGm.Point3d) As Double


        '~~~ Calculates azimuth between two points.
        Dim dX As Double
        Dim dY As Double
        Azimuth = 0
        dX = Point2.X - Point1.X                                            '~~~ Difference in X.
        dY = Point2.Y - Point1.Y                                            '~~~ Difference in Y.
        If (dY <> 0 AndAlso dX <> 0) Then
            ' Converts the math angle to a north-based clockwise angle. For dX = 1, dY = 1: 90 -
            ' 45 = 45. For dX = -1, dY = 1: 90 + 45 = 135, then +180 = 315 (northwest).
            Azimuth = 90 - Math.Atan(dY / dX) * (180 / Math.PI)             '~~~ General Solution First & Fourth Quadrants.
            If dX < 0 Then Azimuth += 180                                   '~~~ General Solution Second and Third Quadrants.
        ElseIf (dY > 0 AndAlso dX = 0) Then
            Azimuth = 0                                                     '~~~ Special North Direction.
        ElseIf (dY < 0 AndAlso dX = 0) Then
            Azimuth = 180                                                   '~~~ Special South Direction.
        ElseIf (dY = 0 AndAlso dX < 0) Then
            Azimuth = 270                                                   '~~~ Special West Direction.
        ElseIf (dY = 0 AndAlso dX > 0) Then
            Azimuth = 90                                                    '~~~ Special East Direction.
        End If
    End Function
    ''' <summary>
    ''' Maps a degree azimuth to a radian math angle. The exact-value branches give the same numbers
    ''' as the limits of the neighbouring ranges. A single 360 is removed above 360, and a value
    ''' that matches no branch, such as a negative one, returns the default 0.
    ''' </summary>
    Public Function Azimuth2Math(ByVal OrgAzi As Double) As Double

        '~~~ Converts an azimuth direction into an Angle.
        If OrgAzi > 360.0 Then OrgAzi -= 360.0
        Dim CnvVal As Double
        If OrgAzi = 0.0 Then
            CnvVal = (Math.PI / 2)
        ElseIf OrgAzi > 0.0 AndAlso OrgAzi < 90.0 Then
            CnvVal = (Math.PI / 2) - SupGenMath.Deg2Rad(OrgAzi)
        ElseIf OrgAzi = 90.0 Then
            CnvVal = 0.0
        ElseIf OrgAzi > 90.0 AndAlso OrgAzi < 180.0 Then
            ' For example, azimuth 135 (southeast) gives 2*pi - 45 degrees, which is 315 degrees
            ' counterclockwise from east. Azimuth 225 gives pi + 45 degrees, and 315 gives pi - 45
            ' degrees.
            CnvVal = (2 * Math.PI) - SupGenMath.Deg2Rad(OrgAzi - 90.0)
        ElseIf OrgAzi = 180.0 Then
            CnvVal = (3 * Math.PI / 2)
        ElseIf OrgAzi > 180.0 And OrgAzi < 270.0 Then
            CnvVal = (Math.PI) + SupGenMath.Deg2Rad((270.0 - OrgAzi))
        ElseIf OrgAzi = 270.0 Then
            CnvVal = (Math.PI)
        ElseIf OrgAzi > 270.0 And OrgAzi < 360.0 Then
            CnvVal = (Math.PI) - SupGenMath.Deg2Rad(OrgAzi - 270.0)
        ElseIf OrgAzi = 360.0 Then
            CnvVal = (Math.PI / 2)
        End If
        Return CnvVal
    End Function
    Public Function AzimuthNormal(ByVal ChkVal As Double) As Double

        '~~~ Converts the azimuth to being between zero and three hundred and sixty-degrees (0 to 360).
        If ChkVal > 0.0 Then
            Do While ChkVal > 360.0
                ChkVal -= 360.0
            Loop
        ElseIf ChkVal < 0.0 Then
            ChkVal = 360.0 - Math.Abs(ChkVal)
        End If
        Return ChkVal
    End Function
    Public Function AzimuthSouth(ByVal NorAzi As Double) As Double

        '~~~ Gets the reverse of the Azimuth (Back Azimuth).
        Dim CnvVal As Double = NorAzi + 180
        If CnvVal >= 360.0 Then CnvVal -= 360.0
        Return CnvVal
    End Function
    Public Function AzimuthMiddle(ByVal HubPnt As acGm.Point3d, ByVal BakPnt As acGm.Point3d, ByVal ForPnt As acGm.Point3d, ByVal ClkWis As Boolean) As Double


        '~~~ Calculates the Azimuth at the Angle of two azimuths by specifying a rotational direction.
        Dim BegAzi As Double
        Dim EndAzi As Double
        Dim UseAzi As Double = -1
        BegAzi = SupGenMath.Azimuth(HubPnt, BakPnt)
        EndAzi = SupGenMath.Azimuth(HubPnt, ForPnt)
        ' The sweep is measured in the direction opposite to ClkWis. With back azimuth 0 and
        ' forward 90, ClkWis True gives a counterclockwise sweep of 270 from the forward azimuth,
        ' which bisects to 225. ClkWis False gives a clockwise sweep of 90 from the back azimuth,
        ' which bisects to 45. AzimuthNormal then wraps the sum.
        Dim UseAng As Double = SupGenMath.Angle3P(HubPnt, BakPnt, ForPnt, (Not ClkWis))
        If ClkWis = True Then '~~~ Clockwise.
            UseAzi = SupGenMath.AzimuthNormal(SupGenDouble.Add(EndAzi, SupGenDouble.DivideBy(UseAng, 2)))
        Else
            UseAzi = SupGenMath.AzimuthNormal(SupGenDouble.Add(BegAzi, SupGenDouble.DivideBy(UseAng, 2)))
        End If
        Return UseAzi

    End Function
    Public Function BulgeFromAngles(ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal ClkWis As Boolean) As Double
        '~~~ Gets Bulge from start and end angles.
        Dim BegAng As Double
        BulgeFromAngles = 0
        ' Angles are radians. 8*Atan(1) is 2*pi, so a start beyond the end is unwrapped. For
        ' example, start 270 degrees and end 30 degrees become -90 to 30, an included angle of
        ' 120. The bulge is tan(120/4) = 0.577, which is negated for clockwise arcs.
        If StartAngle > EndAngle Then   '~~~ Adjust if wrapping from
            BegAng = StartAngle - (8 * Math.Atan(1)) '~~~ 359 degrees to 1 degree.
        Else
            BegAng = StartAngle
        End If
        BulgeFromAngles = (Math.Tan((EndAngle - BegAng) / 4))
        If ClkWis = True Then BulgeFromAngles = -BulgeFromAngles
    End Function
    Public Function Deg2Rad(ByVal InVal As Double) As Double

        '~~~ Converts degrees into radians.
        Deg2Rad = 0
        If InVal = 0.0 Then Exit Function
        ' For example, 180 gives pi.
        Deg2Rad = Math.PI * (InVal / 180.0)
    End Function
    ''' <summary>
    ''' A Boolean third argument selects this overload. A Double third argument selects the bulge
    ''' overload below.
    ''' </summary>
    Public Function Distance(ByVal Point1 As acGm.Point3d, ByVal Point2 As acGm.Point3d, Optional ByVal Use3D As Boolean = False) As Double
        '~~~ Gets the distance between two points.
        Dim NewEasDif As Double = Point2.X - Point1.X
        Dim NewNorDif As Double = Point2.Y - Point1.Y
        If Use3D = False Then   '~~~ Horizontal.
            Distance = (Math.Sqrt((NewNorDif * NewNorDif) + _
            (NewEasDif * NewEasDif)))
        Else    '~~~ 3D.
            Dim NewElvDif As Double = Point2.Z - Point1.Z
            Distance = (Math.Sqrt((NewNorDif * NewNorDif) + _
            (NewEasDif * NewEasDif) + (NewElvDif * NewElvDif)))
        End If
    End Function
    Public Function Distance(ByVal Point1 As acGm.Point3d, ByVal Point2 As acGm.Point3d, ByVal BulFac As Double) As Double   '~~~ With Bulge Factor.

        Dim NewEasDif As Double = Point2.X - Point1.X
        Dim NewNorDif As Double = Point2.Y - Point1.Y
        Dim CntDis As Double = Math.Sqrt((NewNorDif * NewNorDif) + (NewEasDif * NewEasDif))
        '~~~ Get length of curve (arc).
        If BulFac <> 0.0 Then
            ' The bulge is tan(included/4), so the included angle is 4*atan|b| and the radius is
            ' half the chord over sin(included/2). The arc length is angle times radius. For
            ' example, bulge 1 on chord 2 gives angle pi, radius 1 and length pi. A zero bulge
            ' returns the chord.
            Dim IncAng As Double = Math.Atan(Math.Abs(BulFac)) * 4  '~~~ Included Angle.
            Dim SagRad As Double = Math.Abs(((CntDis * 0.5) / Math.Sin((Math.Atan(Math.Abs(BulFac)) * 2))))
            CntDis = (Math.Abs((IncAng * SagRad)))
        End If
        Return CntDis

    End Function
    Public Function GradePerc(ByVal BegPnt As acGm.Point3d, ByVal EndPnt As acGm.Point3d) As Double
        '~~~ Gets percent grade between to points.
        GradePerc = 0
        ' Rise over horizontal run, in percent. For example, a rise of 2 over 100 gives 2.
        ' Vertically stacked points have zero run and return 0.
        Dim RisVal As Double = EndPnt.Z - BegPnt.Z
        Dim DisVal As Double = SupGenMath.Distance(BegPnt, EndPnt)
        If DisVal <> 0.0 Then
            GradePerc = ((RisVal / DisVal) * 100.0)
        Else
            GradePerc = 0.00
        End If
    End Function
    Public Function Math2Azimuth(ByVal MthAng As Double) As Double

        '~~~ Converts Angle into an Azimuth direction.
        If MthAng < 0.0 Then MthAng = (Math.PI * 2) + MthAng
        Dim CnvVal As Double
        If MthAng = 0.0 Then
            CnvVal = 90.0
        ElseIf MthAng > 0.0 And MthAng < (Math.PI / 2) Then
            CnvVal = 90.0 - SupGenConvert.Rad2Deg(MthAng)
        ElseIf MthAng = (Math.PI / 2) Then
            CnvVal = 0.0
        ElseIf MthAng > (Math.PI / 2) And MthAng < (Math.PI) Then
            ' For example, 3*pi/4 (135 degrees, northwest) gives 360 - (135 - 90) = 315.
            CnvVal = 360.0 - (SupGenConvert.Rad2Deg(MthAng) - 90.0)
        ElseIf MthAng = (Math.PI) Then
            CnvVal = 270.0
        ElseIf MthAng > (Math.PI) And MthAng < (3 * Math.PI / 2) Then
            CnvVal = 270.0 - (SupGenConvert.Rad2Deg(MthAng) - 180.0)
        ElseIf MthAng = (3 * Math.PI / 2) Then
            CnvVal = 180.0
        ElseIf MthAng > (3 * Math.PI / 2) And MthAng < (Math.PI * 2) Then
            CnvVal = 180.0 - (SupGenConvert.Rad2Deg(MthAng) - 270.0)
        ElseIf MthAng = (Math.PI * 2) Then
            CnvVal = 90.0
        End If
        Return CnvVal
    End Function
    Public Function PntEqual(ByVal ChkPt1 As acGm.Point3d, ByVal ChkPt2 As acGm.Point3d, ByVal ConElv As Boolean, Optional ByVal ErrDis As Double = 0.00000001) As Boolean
        '~~~ This will test to see if points are equal.
        Dim RetVal As Boolean = False
        ' Tolerance is applied per axis with strict less-than, so the match zone is a square box
        ' rather than a circle.
        If (Math.Abs(ChkPt1.X - ChkPt2.X) < ErrDis) AndAlso (Math.Abs(ChkPt1.Y - ChkPt2.Y) < ErrDis) Then
            If ConElv = True Then   '~~~ Consider the elevation.
                If (Math.Abs(ChkPt1.Z - ChkPt2.Z) < ErrDis) Then
                    RetVal = True
                End If
            Else    '~~~ Ignore the elevation.
                RetVal = True
            End If
        End If
        Return RetVal
    End Function
    ''' <summary>
    ''' Even-odd ray casting. The extents test filters first, then a horizontal ray is cast from
    ''' ChkPnt toward +X, and each boundary crossing is counted.
    ''' </summary>
    Public Function PntInPoly(ByVal ChkPnt As acGm.Point3d, ByVal BndExt As acDb.Extents3d, ByVal PntLst As List(Of acGm.Point3d), Optional ByVal CntEdg As Boolean = False) As Boolean
        '~~~ Tests to see is poing is within a specified polygon.
        PntInPoly = False
        Dim NewCnt As UInteger
        If SupExtExtents3d.Encloses(BndExt, ChkPnt, True) = True Then    '~~~ If the point is even within the extents.

            Dim UseOneWit As New acGm.Point3d
            Dim UseIntPnt As New acGm.Point3d
            Dim IntTyp As UInteger
            Dim BndPntLst As New List(Of acGm.Point3d)
            BndPntLst.AddRange(PntLst)
            ' The caller's list is copied before closing, so PntLst is not altered. Edges are
            ' consecutive pairs of the returned list, so the last-to-first edge is tested only if
            ' that list repeats the first point.
            BndPntLst = SupExtPoint3d.Closed(BndPntLst, True, 0.00000001)
            ' The ray ends 10 units past the extents' maximum X, so it clears every edge within
            ' the extents.
            UseOneWit = New acGm.Point3d(BndExt.MaxPoint.X + 10, ChkPnt.Y, 0)
            For X As UInteger = 0 To BndPntLst.Count - 2
                IntTyp = PntIntDirDir(ChkPnt, UseOneWit, BndPntLst(X), BndPntLst(X + 1), UseIntPnt)
                ' A vertex hit (3 or 4) counts only when the edge's other end lies above the ray,
                ' so a crossing vertex counts once and a touching vertex evenly.
                If IntTyp = 1 Or (IntTyp = 3 AndAlso BndPntLst(X + 1).Y > ChkPnt.Y) Or (IntTyp = 4 AndAlso BndPntLst(X).Y > ChkPnt.Y) Then
                    NewCnt += 1
                End If
            Next
            ' An odd count means inside. A point exactly on the boundary can give an even count,
            ' which is why CntEdg adds the vertex and edge checks below.
            If NewCnt Mod 2 = 1 Then
                PntInPoly = True
            ElseIf CntEdg = True Then
                '~~~ Counts polygon edges as within polygon.
                For Each ChkPnt1 As acGm.Point3d In BndPntLst
                    If PntEqual(ChkPnt, ChkPnt1, False) Then
                        PntInPoly = True
                        Exit For
                    End If
                Next
                If PntInPoly = False Then
                    ' Edge test uses PntIsOnLine and its default angular tolerance.
                    For X As UInteger = 0 To BndPntLst.Count - 2
                        If PntIsOnLine(BndPntLst(X), BndPntLst(X + 1), ChkPnt) = True Then
                            PntInPoly = True
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Collinearity is an azimuth match within AngFuz degrees, so the lateral tolerance grows with
    ''' distance. At 100 units, 0.01 degrees allows about 0.017 off the line. The distance check
    ''' then rejects points beyond EndPnt. The test is horizontal only.
    ''' </summary>
    Public Function PntIsOnLine(ByVal BegPnt As acGm.Point3d, ByVal EndPnt As acGm.Point3d, ByVal ChkPnt As acGm.Point3d, Optional ByVal AngFuz As Double = 0.01) As Boolean
        PntIsOnLine = False
        If SupGenDouble.FuzzEqual(SupGenMath.Azimuth(BegPnt, EndPnt), SupGenMath.Azimuth(BegPnt, ChkPnt), AngFuz) Then
            If SupGenMath.Distance(BegPnt, ChkPnt) <= SupGenMath.Distance(BegPnt, EndPnt) Then
                PntIsOnLine = True
            End If
        End If
    End Function
    Public Function PntOnLine(ByVal BegPnt As acGm.Point3d, ByVal EndPnt As acGm.Point3d, ByVal HorDis As Double) As acGm.Point3d
        '~~~ Gets a point a distance along a line between two points.
        If SupGenMath.PntEqual(BegPnt, EndPnt, False) = False Then
            Dim Azi As Double = SupGenMath.Azimuth(BegPnt, EndPnt)
            Dim Dis As Double = SupGenMath.Distance(BegPnt, EndPnt)
            ' HorDis is a horizontal distance, so values beyond the segment length extrapolate
            ' past EndPnt.
            Dim MidPnt As acGm.Point3d = SupGenMath.PntPolar(BegPnt, Azi, HorDis, Double.MinValue)
            Dim Dst As Double = SupGenMath.Distance(BegPnt, EndPnt)
            ' Z is interpolated by the horizontal fraction. Beg (0,0,0), End (10,0,5) and HorDis 4
            ' give (4,0,2).
            PntOnLine = (New acGm.Point3d(MidPnt.X, MidPnt.Y, BegPnt.Z + (HorDis / Dst) * (EndPnt.Z - BegPnt.Z)))
        Else    '~~~ Same location.
            ' Coincident plan positions have no direction, so the point moves vertically by
            ' HorDis: up when EndPnt is higher, otherwise down.
            PntOnLine = (New acGm.Point3d(BegPnt.X, BegPnt.Y, BegPnt.Z + IIf(EndPnt.Z > BegPnt.Z, HorDis, -HorDis)))
        End If

    End Function
    Public Function PntPolar(ByVal BegPnt As acGm.Point3d, ByVal UseAzi As Double, ByVal UseDis As Double, Optional ByVal SetElv As Double = -1.7976931348623157E+308) As acGm.Point3d
        '~~~ Derives point with azimuth and distance.
        Dim NewNor As Double = BegPnt.Y + (UseDis * Math.Cos(UseAzi * (Math.PI / 180)))    '~~~ Deg2Rad
        Dim NewEas As Double = BegPnt.X + (UseDis * Math.Sin(UseAzi * (Math.PI / 180)))    '~~~ Deg2Rad
        ' The default equals Double.MinValue and acts as a sentinel: only a larger SetElv
        ' overrides BegPnt.Z.
        Dim NewElv As Double = IIf(SetElv > -1.7976931348623157E+308, SetElv, BegPnt.Z)
        Return (New acGm.Point3d(NewEas, NewNor, NewElv))
    End Function
    Public Function PntPerpendicular(ByVal BegPnt As acGm.Point3d, ByVal EndPnt As acGm.Point3d, ByVal PrjPnt As acGm.Point3d) As acGm.Point3d

        '~~~ This will project a point perpendicular to a line.

        Dim U As Double = ((EndPnt.Y - BegPnt.Y) * (PrjPnt.X - BegPnt.X) - (EndPnt.X - BegPnt.X) * (PrjPnt.Y - BegPnt.Y)) / ((EndPnt.Y - BegPnt.Y) ^ 2 + (EndPnt.X - BegPnt.X) ^ 2)
        ' U is the cross product over the squared length. Moving by U along the line's normal
        ' lands on the foot. Beg (0,0), End (10,0) and P (3,4) give U = -40/100 = -0.4, so X1 = 3
        ' and Y1 = 4 - 4 = 0.
        Dim X1 As Double = PrjPnt.X - U * (EndPnt.Y - BegPnt.Y)
        Dim Y1 As Double = PrjPnt.Y + U * (EndPnt.X - BegPnt.X)
        Dim NewDis As Double = SupGenMath.Distance(BegPnt, New acGm.Point3d(X1, Y1, 0))
        Dim TotDis As Double = SupGenMath.Distance(BegPnt, EndPnt)
        ' Elevation uses the distance from BegPnt to the projected foot over the line length.
        Dim NewElv As Double = BegPnt.Z + ((NewDis / TotDis) * (EndPnt.Z - BegPnt.Z))
        Return (New acGm.Point3d(X1, Y1, NewElv))
    End Function
    Public Function SignCompare(ByVal ValOne As Double, ByVal ValTwo As Double) As Boolean
        '~~~ Returns boolean if the signs of does doubles are the same.
        SignCompare = False
        ' A zero ValTwo pairs with either sign of ValOne, but a zero ValOne pairs only with a zero
        ' ValTwo, so (-1, 0) is True while (0, -1) is False.
        If ValOne < 0.0 And ValTwo <= 0.0 Then
            SignCompare = True
        ElseIf ValOne > 0.0 And ValTwo >= 0.0 Then
            SignCompare = True
        ElseIf ValOne = 0.0 And ValTwo = 0.0 Then
            SignCompare = True
        End If
    End Function
#End Region

End Module
Public Module MeshSupport

#Region "Import/Export Filters"
    ''' <summary>
    ''' Captions for the mesh import dialog. The 3ds entry is offered only while a debugger is
    ''' attached.
    ''' </summary>
    Public Function MesImportFilters() As List(Of String)
        Dim RetLst As New List(Of String)
        RetLst.Add("Alias Wavefront Object (*.obj)")
        If Debugger.IsAttached Then
            RetLst.Add("Autodesk 3dStudio Files (*.3ds)")
        End If
        RetLst.Add("Khronos Collada Files (*.dae)")
        RetLst.Add("Polygon File Format (*.ply)")
        RetLst.Add("Stereolithography Surface Mesh (*.stl)")
        Return RetLst
    End Function
    ''' <summary>
    ''' The two STL captions differ only by the words Ascii and Binary, which MesOutputOption relies
    ''' on.
    ''' </summary>
    Public Function MesExportFilters() As List(Of String)
        Dim RetLst As New List(Of String)
        RetLst.Add("Alias Wavefront Object (*.obj)")
        RetLst.Add("Polygon File Format (*.ply)")
        RetLst.Add("Stereolithography Surface Mesh Ascii (*.stl)")
        RetLst.Add("Stereolithography Surface Mesh Binary (*.stl)")
        Return RetLst
    End Function
    Public Function MesOutputOption(ByVal FltStr As String) As Integer
        MesOutputOption = 0
        ' Matching is case-insensitive. The STL Ascii caption returns 1 and the Binary caption
        ' returns 2. OBJ, PLY, or an STL caption with neither word returns 0.
        If FltStr.ToUpper.Contains("*.STL") = True Then     '~~~ Stereolithography Surface Mesh.
            If FltStr.ToUpper.Contains("ASCII") = True Then
                MesOutputOption = 1
            ElseIf FltStr.ToUpper.Contains("BINARY") = True Then
                MesOutputOption = 2
            End If
        End If
    End Function
#End Region

#Region "Variables and Declares"
    ''' <summary>
    ''' One mesh face as three vertex indices plus a material name.
    ''' </summary>
    Public Structure MesTriangle
        Public Id1 As UInteger      '~~~ Vertex One.
        Public Id2 As UInteger      '~~~ Vertex Two.
        Public Id3 As UInteger      '~~~ Vertex Three.
        Public Mat As String        '~~~ Material Name.
    End Structure
#End Region

End Module

Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Runtime.CompilerServices


Partial Public Module SupExtPoint3d
#Region "SupExtPoint3d.Enums"
    '''GradeMethod
    ''' -- Degree --    The average slope in degrees Degree
    ''' -- Percent --   The average slope as a vertical percentage (determines rise per 100 units of run) Percent
    ''' -- Ratio --     The average slope as a vertical ratio (determines X units of run per 1 unit of rise) Ratio
    ''' -- Vertical --  The vertical rise of the line by setting the elevation difference between points
    ''' 
    Public Enum GradeMethod As Short
        Degree = 1
        Percent = 2
        Ratio = 3
        ''' --set a vertical rise or drop in grade between two line vertices--
        Vertical = 4
    End Enum

    '''CentroidMethod
    ''' -- Average --        The X and Y arithmetic averages of a two-dimensional collection of vertices.
    ''' -- Median --         The X and Y median for a two-dimensional collection of vertices.
    ''' -- Standard --       The actual area centroid of a region.
    ''' -- HalfExtents --    The middle of the extents for a two-dimensional collection of vertices.
    ''' -- AlwaysInside --   A point on the XY plane that is inside a specified boundary if it encloses the centroid.
    Public Enum CentroidMethod As Short
        Average = 0
        Median = 1
        Standard = 2
        HalfExtents = 3
        AlwaysInside = 4
    End Enum
#End Region
#Region "SupExtPoint3d.Functions.Departure, DistanceTo, DistOnLine, HeightAbove, HeightBetween, HullAngle"
    ''' <summary>
    ''' Calculates the distance between two points, in 2D or, when Use3D is True, in 3D.
    ''' </summary>
    ''' <param name="PriPnt"></param>
    ''' <param name="SecPnt"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function DistanceTo(ByVal PriPnt As Point3d, ByVal SecPnt As Point3d, ByVal Use3D As Boolean) As Double
        Dim WrkDis As Double = 0
        Dim EstXDf, EstYDf, EstZDf As Double

        EstXDf = SecPnt.X - PriPnt.X
        EstYDf = SecPnt.Y - PriPnt.Y
        ' With Use3D False, Z is ignored.
        If Not Use3D Then
            WrkDis = Math.Sqrt(EstYDf * EstYDf + EstXDf * EstXDf)
        Else
            EstZDf = SecPnt.Z - PriPnt.Z
            WrkDis = Math.Sqrt(EstYDf * EstYDf + EstXDf * EstXDf + EstZDf * EstZDf)
        End If
        Return WrkDis
    End Function
    ''' <summary>
    ''' Calculates the distance to a point along a line joined by two points.
    ''' The results can be used to geometrically block a grading on a line or vector that travels upwards or downwards in elevation.
    ''' To test for a level you would add a zero check on the results before using the results.
    ''' </summary>
    ''' <param name="BegPnt">The beginning point of the line.</param>
    ''' <param name="EndPnt">The ending point of the line</param>
    ''' <param name="DesElv">The desired elevation in which the distance is to be measured to.</param>
    ''' <returns></returns>
    <Extension()>
    Public Function DistOnLine(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal DesElv As Double) As Double
        Dim TmpLen, TmpDis As Double

        ' The result stays 0 when the line is level in Z or when DesElv is not strictly between
        ' the two end elevations. A result of 0 therefore cannot be told apart from a hit exactly
        ' at BegPnt.
        DistOnLine = 0.0

        TmpLen = BegPnt.DistanceTo(EndPnt, False)
        If EndPnt.Z > BegPnt.Z Then
            If DesElv > BegPnt.Z Then
                If DesElv < EndPnt.Z Then
                    ' The distance is measured in plan from BegPnt. Example: BegPnt Z 10, EndPnt Z
                    ' 20, plan length 100 and DesElv 15 give 50.
                    TmpDis = TmpLen * ((DesElv - BegPnt.Z) / (EndPnt.Z - BegPnt.Z))
                    DistOnLine = TmpDis
                End If
            End If
        ElseIf BegPnt.Z > EndPnt.Z Then
            If DesElv > EndPnt.Z Then
                If DesElv < BegPnt.Z Then
                    ' On a falling line the distance is still measured from BegPnt. Example:
                    ' BegPnt Z 20, EndPnt Z 10, length 100 and DesElv 12 give 100 - 100 * 0.2 =
                    ' 80.
                    TmpDis = TmpLen - TmpLen * ((DesElv - EndPnt.Z) / (BegPnt.Z - EndPnt.Z))
                    DistOnLine = TmpDis
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns a point with no elevation value or the elevation value it was set to.
    ''' </summary>
    ''' <param name="OrgPnt">The point to flatten or set to the desired elevation.</param>
    ''' <param name="NewElv">The desired elevation to set the point to.</param>
    ''' <returns></returns>
    <Extension()>
    Public Function Flattened(ByVal OrgPnt As Point3d, Optional ByVal NewElv As Double = 0.0) As Point3d
        Flattened = New Point3d(OrgPnt.X, OrgPnt.Y, NewElv)
    End Function
    ''' <summary>
    ''' Compares two 3D points for equality within a small benchmark for error.
    ''' This is useful when testing equality where error exists.
    ''' </summary>
    ''' <returns></returns>
    <Extension()>
    Public Function FuzzEquals(ByVal PriPnt As Point3d, ByVal SecPnt As Point3d) As Boolean
        ' Compares in 3D with a tolerance of 1e-8.
        FuzzEquals = SupGenMath.PntEqual(PriPnt, SecPnt, True, 0.00000001)
    End Function
    ''' <summary>
    ''' Returns the point that is half the distance between two points. Also known as the center point of a line.
    ''' </summary>
    ''' <param name="PriPnt">A 3D Point</param>
    ''' <param name="SecPnt">A 3D Point</param>
    ''' <returns></returns>
    <Extension()>
    Public Function HalfWayTo(ByVal PriPnt As Point3d, ByVal SecPnt As Point3d) As Point3d
        HalfWayTo = SupGenMath.PntOnLine(PriPnt, SecPnt, PriPnt.DistanceTo(SecPnt, False) * 0.5)
    End Function
    ''' <summary>
    ''' Pseudo-angle used in place of Atan2. Ydif/(|dx|+|dy|) lies in -1..1, and the quadrant
    ''' adjustments map the direction to 0..4, which is scaled to 0..360 counterclockwise from +X.
    ''' The value rises with the true angle but does not equal it: (0,0) to (1,1) gives 45, while
    ''' (0,0) to (2,1) gives 30 rather than about 26.6.
    ''' </summary>
    Private Function HullAngle(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Dim Xdif As Double = x2 - x1
        Dim xAbs As Double = Math.Abs(Xdif)
        Dim Ydif As Double = y2 - y1
        Dim yAbs As Double = Math.Abs(Ydif)
        Dim Angle = 0.0
        ' Coincident points get 40, which is 3600 after scaling. That equals the 3600 start value
        ' of OldAng in HullGraham, and that test is strict, so a point lying on the current corner
        ' is never chosen.
        If xAbs + yAbs = 0 Then
            Angle = 40
        Else
            Angle = Ydif / (xAbs + yAbs)
        End If

        If Xdif < 0 Then
            Angle = 2 - Angle
        ElseIf Ydif < 0 Then
            Angle = 4 + Angle
        End If

        HullAngle = Angle * 90.0
    End Function
#End Region
#Region "SupExtPoint3d.Functions.IsValid, Nudged"
    ''' <summary>
    ''' Evaluates if the point X, Y and Z does not equal 0
    ''' </summary>
    ''' <param name="WrkPnt">The point to evaluate.</param>
    ''' <returns>True if the point is not 0,0,0.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IsValid(ByVal WrkPnt As Point3d) As Boolean
        Dim IsVal As Boolean = False
        ' A coordinate of 1e20 or more in size fails. So does the origin.
        If Math.Abs(WrkPnt.X) < 1.0E+20 Then
            If Math.Abs(WrkPnt.Y) < 1.0E+20 Then
                If Math.Abs(WrkPnt.Z) < 1.0E+20 Then
                    IsVal = Not (WrkPnt.X = 0 AndAlso WrkPnt.Y = 0 AndAlso WrkPnt.Z = 0)
                End If
            End If
        End If
        Return IsVal
    End Function
    ''' <summary>
    ''' Moves the point a random amount within a reliable range.
    ''' This method is best used to break up a point that intersects with another point on a line to avoid 0 length segments.
    ''' </summary>
    ''' <returns></returns>
    <Extension()>
    Public Function Nudged(ByVal OrgPnt As Point3d, Optional ByVal UseFac As Double = 0.0001) As Point3d

        ' The shift is between 0 and 10 times UseFac, which is 0.001 with the default. X and Y
        ' move by the same amount in opposite directions, and Z is kept.
        Dim rndBreak As Double = New Random().NextDouble * UseFac * 10

        ' Whether the clock's second is past 30 decides which of the two diagonal directions the
        ' point moves in.
        If DateTime.Now.Second > 30 Then
            Nudged = New Point3d(SupGenDouble.Add(OrgPnt.X, rndBreak), SupGenDouble.Subtract(OrgPnt.Y, rndBreak), OrgPnt.Z)
        Else
            Nudged = New Point3d(SupGenDouble.Subtract(OrgPnt.X, rndBreak), SupGenDouble.Add(OrgPnt.Y, rndBreak), OrgPnt.Z)
        End If

    End Function
#End Region
#Region "SupExtPoint3d.Functions.PartWayTo, PntLineway, PntLeft, PntRight, PntTo, PntPolar"
    ''' <summary>
    ''' Returns the point for a given percentage of distance along a line.
    ''' The opposite is PointTo which returns the point to a given distance.
    ''' </summary>
    ''' <param name="PriPnt">The beginning point</param>
    ''' <param name="SecPnt">The ending point</param>
    ''' <param name="DisPer">The distance as a percentage decimal. If you want 50% then it should read .50 for fifty percent.</param>
    ''' <returns></returns>
    <Extension()>
    Public Function PartWayTo(ByVal PriPnt As Point3d, ByVal SecPnt As Point3d, ByVal DisPer As Double) As Point3d
        PartWayTo = SupGenMath.PntOnLine(PriPnt, SecPnt, SupGenMath.Distance(PriPnt, SecPnt, False) * DisPer)
    End Function
    ''' <summary>
    ''' PointLeft returns a point to the Left of a point on a Line, 3D patched SupGenMath.PntLeft()
    ''' </summary>
    ''' <param name="PriPnt">First or Beginning Point of the Base Line</param>
    ''' <param name="SecPnt">Second or Ending Point of the Base Line</param>
    ''' <param name="UseDis">Distance from the first point to the end point</param>
    ''' <param name="OfsDis">Offset from the Distance to the Computed Point to the Left</param>
    ''' <returns></returns>
    <Extension()>
    Public Function PointLeft(ByVal PriPnt As Point3d, ByVal SecPnt As Point3d, ByVal UseDis As Double, ByVal OfsDis As Double) As Point3d
        Dim WrkPnt As Point3d
        WrkPnt = SupGenMath.PntPolar(PriPnt, SupGenMath.Azimuth(PriPnt, SecPnt), UseDis, Double.MinValue)
        WrkPnt = SupGenMath.PntPolar(WrkPnt, SupGenMath.Azimuth(PriPnt, SecPnt) + 270.0, OfsDis, Double.MinValue)
        ' The elevation is interpolated along the line by UseDis. Example: PriPnt Z 10, SecPnt Z
        ' 20, plan length 100 and UseDis 25 give 12.5. Points that coincide in plan divide by zero
        ' here.
        SetElevAbsolute(WrkPnt, PriPnt.Z + (SecPnt.Z - PriPnt.Z) * (UseDis / PriPnt.DistanceTo(SecPnt, False)))
        PointLeft = WrkPnt
    End Function
    ''' <summary>
    ''' PointRight returns a point to the Right of a point on a Line, 3D patched SupGenMath.PntRight()
    ''' </summary>
    ''' <param name="PriPnt">First or Beginning Point of the Base Line</param>
    ''' <param name="SecPnt">Second or Ending Point of the Base Line</param>
    ''' <param name="UseDis">Distance from the first point to the end point</param>
    ''' <param name="OfsDis">Offset from the Distance to the Computed Point to the Right</param>
    ''' <returns></returns>
    <Extension()>
    Public Function PointRight(ByVal PriPnt As Point3d, ByVal SecPnt As Point3d, ByVal UseDis As Double, ByVal OfsDis As Double) As Point3d
        Dim WrkPnt As Point3d
        WrkPnt = SupGenMath.PntPolar(PriPnt, SupGenMath.Azimuth(PriPnt, SecPnt), UseDis, Double.MinValue)
        WrkPnt = SupGenMath.PntPolar(WrkPnt, SupGenMath.Azimuth(PriPnt, SecPnt) + 90.0, OfsDis, Double.MinValue)
        SetElevAbsolute(WrkPnt, PriPnt.Z + (SecPnt.Z - PriPnt.Z) * (UseDis / PriPnt.DistanceTo(SecPnt, False)))
        PointRight = WrkPnt
    End Function
    ''' <summary>
    '''     Returns the point for a given distance along a line.
    '''     The opposite is PartWayTo which returns the point of distance as a percentage.
    ''' </summary>
    ''' <param name="PriPnt">The beginning point.</param>
    ''' <param name="SecPnt">The direction to travel to.</param>
    ''' <param name="UseDis">The distance to travel in the direction, PriPnt -/-/-> SecPnt.</param>
    ''' <returns></returns>
    <Extension()>
    Public Function PointTo(ByVal PriPnt As Point3d, ByVal SecPnt As Point3d, ByVal UseDis As Double) As Point3d
        PointTo = PointPolar(PriPnt, SupGenMath.Azimuth(PriPnt, SecPnt), UseDis)
    End Function
    ''' <summary>
    ''' PointPolar returns a point with the given Angle and Distance from a base point.
    ''' </summary>
    ''' <param name="BegPnt">The point to start at.</param>
    ''' <param name="UseAzi">The angle or azimuth to travel.</param>
    ''' <param name="UseDis">The distance to travel in the direction of the angle or azimuth.</param>
    ''' <returns></returns>
    <Extension()>
    Public Function PointPolar(ByVal BegPnt As Point3d, ByVal UseAzi As Double, ByVal UseDis As Double) As Point3d
        Dim PtYValue As Double
        Dim PtXValue As Double
        Dim PtZValue As Double
        ' The azimuth is in degrees, clockwise from +Y, because cosine feeds Y and sine feeds X.
        ' Example: from (0,0), azimuth 90 and distance 10 give (10,0). Z is kept.
        PtYValue = BegPnt.Y + (UseDis * Math.Cos(UseAzi * Math.PI / 180.0))
        PtXValue = BegPnt.X + (UseDis * Math.Sin(UseAzi * Math.PI / 180.0))
        PtZValue = BegPnt.Z
        'Return value
        PointPolar = New Point3d(PtXValue, PtYValue, PtZValue)
    End Function
#End Region
#Region "SupExtPoint3d.Functions.Rounded, ScaleBy"
    ''' <summary>
    ''' Returns a rounded X, Y, Z point.
    ''' </summary>
    ''' <param name="OrgPnt">The original or unrounded point.</param>
    ''' <param name="NumDec">The number of decimals to round to.</param>
    ''' <returns></returns>
    <Extension()>
    Public Function Rounded(ByVal OrgPnt As Point3d, Optional ByVal NumDec As Integer = 2) As Point3d
        ' Math.Round with a digit count rounds midpoints to even, so 0.125 to two decimals gives
        ' 0.12.
        Dim XValue As Double = Math.Round(OrgPnt.X, NumDec)
        Dim YValue As Double = Math.Round(OrgPnt.Y, NumDec)
        Dim ZValue As Double = Math.Round(OrgPnt.Z, NumDec)

        Rounded = New Point3d(XValue, YValue, ZValue)
    End Function
    ''' <summary>
    ''' Scales a point from a base point
    ''' </summary>
    ''' <param name="PrcPnt">The point to scale</param>
    ''' <param name="BasPnt">The base point or cartesian marker</param>
    ''' <param name="SclFac">The scale factor</param>
    ''' <returns></returns>
    <Extension()>
    Public Function ScaleBy(ByVal PrcPnt As Point3d, ByVal BasPnt As Point3d, ByVal SclFac As Scale3d) As Point3d
        Dim TmpBrg, TmpDis, TmpElv As Double
        ' Each axis is scaled separately about BasPnt. Example: point (12,8,5), base (10,10,0) and
        ' scale (2,2,1) give (14,6,5).
        TmpBrg = (PrcPnt.X - BasPnt.X) * SclFac.X
        TmpDis = (PrcPnt.Y - BasPnt.Y) * SclFac.Y
        TmpElv = (PrcPnt.Z - BasPnt.Z) * SclFac.Z
        ScaleBy = New Point3d(BasPnt.X + TmpBrg, BasPnt.Y + TmpDis, BasPnt.Z + TmpElv)
    End Function
#End Region
#Region "SupExtPoint3d.Functions.SetThreeDDistance, SlopeTo, West, East, North, South, Up, Down"
    <Extension()>
    Public Function West(ByVal PriPnt As Point3d, ByVal OfsDis As Double) As Point3d
        West = New Point3d(PriPnt.X - OfsDis, PriPnt.Y, PriPnt.Z)
    End Function
    <Extension()>
    Public Function East(ByVal PriPnt As Point3d, ByVal OfsDis As Double) As Point3d
        East = New Point3d(PriPnt.X + OfsDis, PriPnt.Y, PriPnt.Z)
    End Function
    <Extension()>
    Public Function North(ByVal PriPnt As Point3d, ByVal OfsDis As Double) As Point3d
        North = New Point3d(PriPnt.X, PriPnt.Y + OfsDis, PriPnt.Z)
    End Function
    <Extension()>
    Public Function South(ByVal PriPnt As Point3d, ByVal OfsDis As Double) As Point3d
        South = New Point3d(PriPnt.X, PriPnt.Y - OfsDis, PriPnt.Z)
    End Function
    <Extension()>
    Public Function Up(ByVal PriPnt As Point3d, ByVal OfsDis As Double) As Point3d
        Up = New Point3d(PriPnt.X, PriPnt.Y, PriPnt.Z + OfsDis)
    End Function
    <Extension()>
    Public Function Down(ByVal PriPnt As Point3d, ByVal OfsDis As Double) As Point3d
        Down = New Point3d(PriPnt.X, PriPnt.Y, PriPnt.Z - OfsDis)
    End Function
    ''' <summary>
    ''' Gets the slope between the primary and secondary point.
    ''' The slope is returned as a Double fraction, rise over the 2D distance.
    ''' 100% = 1/1, which returns 1.0 and a 45 degree angle on the ground.
    ''' </summary>
    ''' <param name="PriPnt">The beginning point.</param>
    ''' <param name="SecPnt">The direction to travel to.</param>
    ''' <returns></returns>
    <Extension()>
    Public Function SlopeTo(ByVal PriPnt As Point3d, ByVal SecPnt As Point3d) As Double
        Dim AzmSlp As Double = 0.0
        Dim DifElv, DifDis As Double
        DifElv = SecPnt.Z - PriPnt.Z
        DifDis = PriPnt.DistanceTo(SecPnt, False)
        ' Points one above the other in plan return 0 instead of an infinite slope. Example: a
        ' rise of 2 over 50 plan units gives 0.04.
        If DifDis > 0.0 And Not (DifElv = 0.0) Then
            AzmSlp = DifElv / DifDis
        End If
        Return AzmSlp
    End Function
#End Region
#Region "SupExtPoint3d.Functions.To2D, ToStringXY, ToStringXYZ, ToStringYX"
    ''' <summary>
    ''' Returns the X and Y values of a 3D point as a 2D point.
    ''' </summary>
    ''' <param name="CnvPnt">The point to convert</param>
    ''' <returns>Returns a Point2d</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function To2D(ByVal CnvPnt As Point3d) As Point2d
        To2D = New Point2d(CnvPnt.X, CnvPnt.Y)
    End Function
    ''' <summary>
    '''     Returns a string in the format:
    '''         X,Y
    ''' </summary>
    ''' <param name="CnvPnt"></param>
    ''' <param name="FmtStr"></param>
    ''' <returns></returns>
    ''' <remarks>   2018-07-10. </remarks>
    <Extension()>
    Public Function ToStringXY(ByVal CnvPnt As Point3d, Optional ByVal FmtStr As String = "") As String
        Return CnvPnt.X.ToString(FmtStr) & "," & CnvPnt.Y.ToString(FmtStr)
    End Function
    ''' <summary>
    ''' Returns a string in the format:
    '''     X,Y,Z
    ''' </summary>
    ''' <param name="CnvPnt"></param>
    ''' <param name="FmtStr"></param>
    ''' <returns></returns>
    ''' <remarks>   2018-07-10. </remarks>
    <Extension()>
    Public Function ToStringXYZ(ByVal CnvPnt As Point3d, Optional ByVal FmtStr As String = "") As String
        Dim OutStr As String() = {CnvPnt.X.ToString(FmtStr), ",", CnvPnt.Y.ToString(FmtStr), ",", CnvPnt.Z.ToString(FmtStr)}
        Return String.Concat(OutStr)
    End Function
    ''' <summary>
    '''     Returns a string in the format:
    '''         Y,X
    ''' </summary>
    ''' <param name="CnvPnt"></param>
    ''' <returns></returns>
    ''' <remarks>   2018-07-10. </remarks>
    <Extension()>
    Public Function ToStringYX(ByVal CnvPnt As Point3d) As String
        Return CnvPnt.Y.ToString & "," & CnvPnt.X.ToString
    End Function
#End Region
#Region "SupExtPoint3d.Functions.WhichSide"
    ''' <summary>
    ''' Find which side of a line that a point is on.
    ''' </summary>
    ''' <param name="ChkPnt">The point to get its side.</param>
    ''' <param name="BegPnt">The start of the line segment.</param>
    ''' <param name="EndPnt">The end of the line segment.</param>
    ''' <returns>
    ''' -1 = left side
    '''    0 = on linesegment
    '''    1 = right side
    '''    2 = outside linesegment
    ''' </returns>
    ''' <remarks>   2018-07-10. </remarks>
    <Extension()>
    Public Function WhichSide(ByVal ChkPnt As Point3d, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Integer

        ' This is twice the signed triangle area. A positive value means ChkPnt is left of travel
        ' from BegPnt to EndPnt with Y up: for a line along +X, a point at +Y gives a positive
        ' value. Only an exact 0 is treated as collinear.
        Dim AreaVal As Double = (ChkPnt.Y - BegPnt.Y) * (EndPnt.X - BegPnt.X) - (EndPnt.Y - BegPnt.Y) * (ChkPnt.X - BegPnt.X)

        If AreaVal > 0 Then
            Return -1
        Else
            If AreaVal = 0 Then
                ' For a collinear point in the same direction from BegPnt, it is on the segment up
                ' to the segment's length. Otherwise the distance is measured from EndPnt, and a
                ' point behind BegPnt is farther from EndPnt than BegPnt is, so it reports 2.
                If SupGenDouble.FuzzEqual(SupGenMath.Azimuth(BegPnt, EndPnt), SupGenMath.Azimuth(BegPnt, ChkPnt), 0.001) Then
                    If BegPnt.DistanceTo(ChkPnt, False) <= BegPnt.DistanceTo(EndPnt, False) Then
                        Return 0
                    Else
                        ''outside
                        Return 2
                    End If
                Else
                    ''reverse side
                    If EndPnt.DistanceTo(ChkPnt, False) <= EndPnt.DistanceTo(BegPnt, False) Then
                        Return 0
                    Else
                        ''outside
                        Return 2
                    End If
                End If
            Else
                Return 1
            End If
        End If
    End Function
#End Region
#Region "SupExtPoint3d.Functions.Area, Centroid, Elevations"
    ''' <summary>
    '''     Returns a list of the points of an array.
    ''' </summary>
    ''' <param name="PntArr">The array of points to convert.</param>
    ''' <returns></returns>
    <Extension()>
    Public Function ToList(ByVal PntArr() As Point3d) As List(Of Point3d)
        ToList = New List(Of Point3d)
        For Each CurPnt As Point3d In PntArr
            ToList.Add(CurPnt)
        Next CurPnt
    End Function
    ''' <summary>
    '''     Returns the signed 2D area enclosed by a list of points.
    ''' </summary>
    ''' <param name="ChkLst">The boundary points, open or closed.</param>
    ''' <returns></returns>
    <Extension()>
    Public Function Area(ByVal ChkLst As List(Of Point3d)) As Double
        Area = 0.0
        If ChkLst.Count >= 3 Then
            Dim WrkLst As New List(Of Point3d)(ChkLst.ToArray())
            ' A closing duplicate is dropped so its edge is not counted. Fewer than three points
            ' give 0.
            If SupGenMath.PntEqual(WrkLst(WrkLst.Count - 1), WrkLst(0), False, 0.00000001) Then
                WrkLst.RemoveAt(WrkLst.Count - 1)
            End If
            For PntIdx As Integer = 0 To WrkLst.Count - 1
                Dim NxtIdx As Integer
                NxtIdx = IIf(PntIdx < WrkLst.Count - 1, PntIdx + 1, 0)
                ' Clockwise boundaries come out positive. Example: (0,0), (0,1), (1,1), (1,0)
                ' gives +1.
                Area += (WrkLst(NxtIdx).X - WrkLst(PntIdx).X) * (WrkLst(NxtIdx).Y + WrkLst(PntIdx).Y) / 2.0
            Next PntIdx
        End If
    End Function
    ''' <summary>
    '''     Returns the arithmetic average of the X, Y and Z values of a list of points.
    ''' </summary>
    ''' <param name="PntLst">The points to average.</param>
    ''' <returns></returns>
    <Extension()>
    Public Function Average(ByVal PntLst As List(Of Point3d)) As Point3d
        Dim XValue, ZValue, YValue As Double
        For Each CurPnt As Point3d In PntLst
            XValue += CurPnt.X
            YValue += CurPnt.Y
            ZValue += CurPnt.Z
        Next CurPnt
        ' An empty list gives 0/0, which yields NaN coordinates.
        XValue /= SupExtInteger.ToDouble(PntLst.Count)
        YValue /= SupExtInteger.ToDouble(PntLst.Count)
        ZValue /= SupExtInteger.ToDouble(PntLst.Count)
        Average = New Point3d(XValue, YValue, ZValue)
    End Function
    ''' <summary>
    '''     Returns a List of Segment objects, with the Center point being one or any of the points in the PntLst.
    '''     The azimuths are evenly distributed on the line based on the given List of Points using the VecLen as the length of the vector from the center.
    ''' </summary>
    ''' <param name="PntLst"></param>
    ''' <param name="VecLen"></param>
    ''' <returns>
    '''     A List of Segment objects of all of the the Bisector lines found at each given point from the List of Points.
    ''' </returns>
    <Extension()>
    Public Function Bisectors(ByVal PntLst As List(Of Point3d), ByVal VecLen As Double, Optional ByVal ClkWis As Boolean = True) As List(Of Segment)
        Dim BisLns As New List(Of Segment)
        Dim AngToP, AngToN As Double
        Dim AftPlt, ToPlt As Point3d
        Dim CnrAng As Double
        Dim CnrSeg As Segment
        ' At least two points are needed; with a single point the else branch reads index -1.
        For x As Integer = 0 To PntLst.Count - 1

            AngToP = 0.0
            AngToN = 0.0
            ''If the loop is at the first node set AngToP at (AngToN + 180.0)
            If x < PntLst.Count - 1 Then
                AngToN = SupGenMath.Azimuth(PntLst(x), PntLst(x + 1))
                If x = 0 Then
                    ' An end node has only one neighbor, so a direction 180 degrees from that
                    ' neighbor stands in for the missing one. Every node then has two directions
                    ' to bisect.
                    AngToP = AngToN + 180.0
                Else
                    AngToP = SupGenMath.Azimuth(PntLst(x), PntLst(x - 1))
                End If
            Else
                ''If the loop is the last node keep AngToP
                AngToP = SupGenMath.Azimuth(PntLst(x), PntLst(x - 1))
                AngToN = AngToP + 180.0
            End If

            ToPlt = SupGenMath.PntPolar(PntLst(x), AngToP, 1.0, Double.MinValue)
            AftPlt = SupGenMath.PntPolar(PntLst(x), AngToN, 1.0, Double.MinValue)

            CnrAng = SupGenMath.AzimuthMiddle(PntLst(x), ToPlt, AftPlt, ClkWis)
            CnrSeg = New Segment
            CnrSeg.BegPnt = PntLst(x)
            CnrSeg.EndPnt = SupGenMath.PntPolar(CnrSeg.BegPnt, CnrAng, VecLen, Double.MinValue)

            BisLns.Add(CnrSeg)

        Next x


        Return BisLns
    End Function
    ''' <summary>
    '''     Returns a projected 2D Centroid of a list of points.
    '''     The standard method calculates true centroid for an oddly shaped object that is likely to have many vertices.
    ''' </summary>
    ''' <param name="ChkLst"></param>
    ''' <param name="CalMth">   
    '''        CentroidMethod.
    '''           -- Average --        
    '''             The X and Y arithmetic averages of a two-dimensional collection of vertices.
    '''           -- Median --         
    '''             The X and Y median for a two-dimensional collection of vertices.
    '''           -- Standard --       
    '''             The actual area centroid of a region.
    '''           -- HalfExtents --    
    '''             The middle of the extents for a two-dimensional collection of vertices.
    '''           -- AlwaysInside --   
    '''             A point on the XY plane that is inside a specified boundary if it encloses the centroid.
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Centroid(ByVal ChkLst As List(Of Point3d), Optional ByVal CalMth As CentroidMethod = CentroidMethod.Standard) As Point3d
        Dim XValue, YValue As Double
        Dim ZValue As Double
        Dim PntVar As Point3d = Nothing

        Dim DirLst As New List(Of Point3d)(ChkLst.ToArray())
        ' One point returns itself and two points return their midpoint, whatever CalMth is. An
        ' empty list throws at the closure check below.
        If DirLst.Count = 1 Then
            PntVar = DirLst(0)
        ElseIf DirLst.Count = 2 Then
            PntVar = DirLst(0).HalfWayTo(DirLst(1))
        Else
            Dim BndEnt As Extents3d = Extents(ChkLst)

            ' The closing duplicate is dropped so that the first vertex is not counted twice by
            ' Average and Median.
            If SupGenMath.PntEqual(DirLst(DirLst.Count - 1), DirLst(0), False, 0.00000001) Then
                DirLst.RemoveAt(DirLst.Count - 1)
            End If

            Select Case CalMth
                Case CentroidMethod.Average
                    Dim AvgPnt, TotPnt As New Point3d
                    For Each CurPnt As Point3d In DirLst
                        AvgPnt = CurPnt

                        TotPnt = New Point3d(TotPnt.X + AvgPnt.X, TotPnt.Y + AvgPnt.Y, TotPnt.Z + AvgPnt.Z)
                    Next CurPnt
                    YValue = TotPnt.Y / DirLst.Count
                    XValue = TotPnt.X / DirLst.Count
                    ZValue = TotPnt.Z / DirLst.Count
                    PntVar = New Point3d(XValue, YValue, ZValue)
                Case CentroidMethod.Median
                    Dim YList, XList, ZList As New List(Of Double)
                    For Each PntVal As Point3d In DirLst
                        YList.Add(PntVal.Y)
                        XList.Add(PntVal.X)
                        ZList.Add(PntVal.Z)
                    Next PntVal
                    PntVar = New Point3d(SupGenDouble.Median(XList), SupGenDouble.Median(YList), SupGenDouble.Median(ZList))
                Case CentroidMethod.Standard
                    ' Points are first shifted so the extents' minimum corner becomes the origin,
                    ' which keeps the cross products small; the shift is added back after the
                    ' division. Area is taken from the unshifted list because moving the points
                    ' does not change it.
                    Dim MoveLst = New List(Of Point3d)
                    For Each CurPnt In DirLst
                        Dim tmpX = CurPnt.X - BndEnt.MinPoint.X
                        Dim tmpY = CurPnt.Y - BndEnt.MinPoint.Y
                        Dim tmpZ = CurPnt.Z - BndEnt.MinPoint.Z
                        MoveLst.Add(New Point3d(tmpX, tmpY, tmpZ))
                    Next
                    Dim Area = ChkLst.Area
                    DirLst = New List(Of Point3d)(MoveLst.ToArray())
                    Dim PntIdx As Integer
                    Dim NxtIdx As UInteger

                    For PntIdx = 0 To DirLst.Count - 1
                        NxtIdx = IIf(PntIdx < DirLst.Count - 1, PntIdx + 1, 0)
                        Dim CrsVal As Double = DirLst(PntIdx).X * DirLst(NxtIdx).Y - DirLst(NxtIdx).X * DirLst(PntIdx).Y
                        XValue += (DirLst(PntIdx).X + DirLst(NxtIdx).X) * CrsVal
                        YValue += (DirLst(PntIdx).Y + DirLst(NxtIdx).Y) * CrsVal
                        ZValue += (DirLst(PntIdx).Z + DirLst(NxtIdx).Z) * CrsVal
                    Next

                    ' Collinear or zero-area input makes Area 0, and these divisions then give
                    ' infinite or NaN coordinates.
                    YValue = YValue / (6.0 * Area)
                    XValue = XValue / (6.0 * Area)
                    ZValue = ZValue / (6.0 * Area)

                    ' Area() sums (x2-x1)(y2+y1)/2, which is the negative of the cross-product
                    ' area used in the loop above, so each quotient comes out with its sign
                    ' flipped. Every moved point has a non-negative X, so a negative X result
                    ' shows that flip, and all three values are negated together.
                    If XValue < 0.0 Then
                        XValue = -XValue
                        YValue = -YValue
                        ZValue = -ZValue
                    End If

                    YValue += BndEnt.MinPoint.Y
                    XValue += BndEnt.MinPoint.X
                    ZValue += BndEnt.MinPoint.Z

                    PntVar = New Point3d(XValue, YValue, ZValue)
                Case CentroidMethod.HalfExtents
                    PntVar = SupExtExtents3d.Center(BndEnt)
                Case CentroidMethod.AlwaysInside
                    PntVar = SupExtExtents3d.Center(BndEnt)
                    ' When the center of the extents falls outside, a horizontal line through it
                    ' is intersected with the closed boundary, first toward the left and then
                    ' toward the right. With exactly two crossings their midpoint is used;
                    ' otherwise the extents center stays.
                    If Not SupGenMath.PntInPoly(PntVar, BndEnt, ChkLst, True) Then
                        DirLst = DirLst.Closed(True)
                        Dim LinSeg1, LinSeg2 As Point3d
                        LinSeg1 = New Point3d(PntVar.X - (SupExtExtents3d.Width(BndEnt) * 0.5), PntVar.Y, PntVar.Z)
                        LinSeg2 = New Point3d(PntVar.X + (SupExtExtents3d.Width(BndEnt) * 0.5), PntVar.Y, PntVar.Z)
                        Dim NewLst = DirLst.Intersects(PntVar, LinSeg1)
                        If NewLst.Count <> 2 Then
                            NewLst = DirLst.Intersects(PntVar, LinSeg2)
                        End If
                        If NewLst.Count = 2 Then
                            PntVar = NewLst(0).HalfWayTo(NewLst(1))
                        End If
                    End If
                    ' AlwaysInside always takes the lowest elevation in the list.
                    PntVar = New Point3d(PntVar.X, PntVar.Y, SupGenDouble.Minimum(ChkLst.Elevations()))
            End Select
        End If
        Centroid = PntVar
    End Function
    ''' <summary>
    ''' Returns a copy of a list of points with a closing point that matches the first, or without it.
    ''' </summary>
    ''' <param name="ChkLst">The list to ensure closes.</param>
    ''' <param name="SetCls">The return list will be closed if true and opened if false.</param>
    ''' <returns>A copy of the parsed list with its ends opened or closed as requested.</returns>
    <Extension()>
    Public Function Closed(ByVal ChkLst As List(Of Point3d), ByVal SetCls As Boolean, Optional ByVal ErrDis As Double = 0.00000001) As List(Of Point3d)
        ' An empty list throws on the end-point comparison.
        Closed = New List(Of Point3d)(ChkLst.ToArray)
        If SetCls Then
            If Not SupGenMath.PntEqual(Closed.Item(Closed.Count - 1), Closed.Item(0), False, ErrDis) Then
                Closed.Add(Closed.Item(0))
            End If
        Else
            ''assume was closed
            If SupGenMath.PntEqual(Closed.Item(Closed.Count - 1), Closed.Item(0), False, ErrDis) Then
                Closed.RemoveAt(Closed.Count - 1)
            End If
        End If
    End Function
    ''' <summary>
    ''' Determines if the list holds a point within a fuzz distance. It does not give the index of the located point.
    ''' </summary>
    ''' <param name="PntLst"></param>
    ''' <param name="ChkPnt"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function Contains(ByVal PntLst As List(Of Point3d), ByVal ChkPnt As Point3d, ByVal FuzVal As Double) As Boolean
        Contains = False
        For idx As Integer = 0 To PntLst.Count - 1
            Dim PntVar As Point3d = PntLst(idx)
            ' This is a box test on each axis, and it is strict, so a difference exactly equal to
            ' FuzVal is not a match.
            If Math.Abs(PntVar.X - ChkPnt.X) < FuzVal Then
                If Math.Abs(PntVar.Y - ChkPnt.Y) < FuzVal Then
                    If Math.Abs(PntVar.Z - ChkPnt.Z) < FuzVal Then
                        Contains = True
                        Exit For
                    End If
                End If
            End If
        Next idx
    End Function
    <Extension()>
    Public Function Contains(ByVal PriLst As List(Of Point3d), SecLst As List(Of Point3d)) As List(Of Point3d)
        ' Returns the points of PriLst that are found in SecLst within 1e-8. Duplicates in PriLst
        ' are all kept.
        Contains = New List(Of Point3d)
        For Each PrcPnt As Point3d In PriLst
            If Contains(SecLst, PrcPnt, 0.00000001) Then
                Contains.Add(PrcPnt)
            End If
        Next PrcPnt
    End Function
    <Extension()>
    Public Sub CheckAdd(ByRef WrkLst As List(Of Point3d), ByVal ChkPnt As Point3d)
        ' List.IndexOf is called without a tolerance, unlike Contains.
        If WrkLst.IndexOf(ChkPnt) = -1 Then
            WrkLst.Add(ChkPnt)
        End If
    End Sub
    ''' <summary>
    '''     Calculates the clockwise state of the collection of vertices and returns True if the orientation of path vertices is clockwise and False if it is counterclockwise.
    ''' </summary>
    ''' <param name="PntLst">The collection of vertices to be checked for clockwise status</param>
    ''' <returns></returns>
    <Extension()>
    Public Function Clockwise(ByVal PntLst As List(Of Point3d)) As Boolean
        Dim CrsSum As Double = 0.0
        If PntLst.Count > 2 Then
            Dim PntArr() As Point3d = PntLst.ToArray
            ' A copy is closed by appending the first point; an already closed list only gains a
            ' zero-length edge.
            ReDim Preserve PntArr(UBound(PntArr) + 1)
            PntArr(UBound(PntArr)) = PntArr(0)
            For IdxVal As UInteger = 0 To UBound(PntArr) - 1
                CrsSum += ((PntArr(IdxVal + 1).X - PntArr(IdxVal).X) * (PntArr(IdxVal + 1).Y + PntArr(IdxVal).Y)) / 2.0
            Next
        End If
        ' This is the same sum as Area, so the result is True exactly when Area is positive. Fewer
        ' than three points give False.
        Return CrsSum > 0.0
    End Function
    <Extension()>
    Public Function ClosestTo(ByVal ChkLst As List(Of Point3d), ByVal RefPnt As Point3d, Optional ByVal MinDis As Double = 0.0) As Point3d
        ' Nothing for a Point3d is (0,0,0). That value is returned for an empty list or when no
        ' point lies within MinDis.
        ClosestTo = Nothing
        ' A single point is returned without the MinDis check.
        If ChkLst.Count = 1 Then
            ClosestTo = ChkLst(0)
        ElseIf ChkLst.Count > 0 Then
            Dim LstDis As Double = Double.MaxValue
            Dim TmpDis As Double
            For Each ChkPnt As Point3d In ChkLst
                TmpDis = RefPnt.DistanceTo(ChkPnt, False)
                ' A MinDis of 0 or less means no distance limit.
                If MinDis > 0.0 Then
                    If TmpDis <= MinDis Then
                        If TmpDis < LstDis Then
                            LstDis = TmpDis
                            ClosestTo = ChkPnt
                        End If
                    End If
                Else
                    If TmpDis < LstDis Then
                        LstDis = TmpDis
                        ClosestTo = ChkPnt
                    End If
                End If
            Next
        End If
    End Function
    <Extension()>
    Public Function Densified(ByVal ChkLst As List(Of Point3d), ByVal TarDis As Double) As List(Of Point3d)
        ''distance and nodes
        ''     Each real existant point gets stored by its distance along the poly line.
        ''     Each added point gets stored once combined with the real points.
        ''     The sorted dictionary keeps the points in order of distance.
        Densified = New List(Of Point3d)
        ' ToPolyline returns a Polyline3d when the points differ in elevation, and the cast to
        ' Polyline below would reject it. Only flat lists are densified; any other list returns
        ' empty.
        If ChkLst.IsFlat Then
            ' Keys are distances along the polyline, so the dictionary holds vertices and added
            ' points in travel order. An added point at exactly an existing distance is dropped.
            Dim PntPrs As New Generic.SortedDictionary(Of Double, Point3d)
            ' When ChkLst is closed, ToPolyline drops its closing duplicate from a copy and sets Closed.
            Using MainLin As Polyline = ChkLst.ToPolyline
                ''first run is to fix nodes on the main portion
                For Each CurPnt As Point3d In SupExtEntity.GetPoints(MainLin)
                    Dim CurDis As Double
                    CurDis = MainLin.GetDistAtPoint(CurPnt)
                    If Not PntPrs.ContainsKey(CurDis) Then PntPrs.Add(CurDis, CurPnt)
                Next CurPnt
                ''second run is to apply new indices
                Dim CurLst As List(Of Point3d) = SupExtEntity.Points(MainLin, TarDis)
                For Each AddPnt As Point3d In CurLst
                    Dim AddDis As Double = MainLin.GetDistAtPoint(AddPnt)
                    If Not PntPrs.ContainsKey(AddDis) Then PntPrs.Add(AddDis, AddPnt)
                Next AddPnt
            End Using
            ''parse sorted dictionary to list
            For Each KeyVar As KeyValuePair(Of Double, Point3d) In PntPrs
                Densified.Add(KeyVar.Value)
            Next KeyVar
        End If
    End Function
    ''' <summary>
    '''     Writes a list of points as points into your drawing.
    ''' </summary>
    ''' <param name="PntLst">The list of points to write to the drawing as points.</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub Draw(ByRef PntLst As List(Of Point3d))

        Dim StrTim As Date = Now
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Creating Point Objects ... ", False)
        ' Lets the editor show the message before the loop runs.
        SupGenSystem.DoEvents()
        ''Sets the objects for insertion into the drawing
        Dim TraTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.TopTransaction
        Dim TraNow As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)

        For Each PrcPnt As Point3d In PntLst
            Using DbsPnt As New DBPoint(PrcPnt)
                DbsPnt.SetDatabaseDefaults()
                TraNow.AppendEntity(DbsPnt)
                TraTrn.AddNewlyCreatedDBObject(DbsPnt, True)
            End Using
        Next
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Creating Point Objects ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.000 Seconds"), True)
        SupGenSystem.DoEvents()
    End Sub
    ''' <summary>
    ''' Determines if the given point is inside of the bounds of a closed set of points.
    ''' </summary>
    ''' <param name="BndPts">The closed points.</param>
    ''' <param name="ChkPnt">The point to be checked.</param>
    ''' <returns>Returns true if the point is inside of the boundary. True if inside, false if outside or on the boundary.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Encloses(ByVal BndPts As List(Of Point3d), ByVal ChkPnt As Point3d) As Boolean
        Encloses = False
        ' A point within 0.0001 in X, Y and Z of any boundary vertex returns False.
        If Not BndPts.Contains(ChkPnt, 0.0001) Then
            'Use a crossing number test.
            'Casts ray from the query point towards positive x-direction
            'and then iterate though each pair of vertices (i;j) of polygon
            Dim j As Integer = BndPts.Count - 1
            ' j starts at the last vertex, so the edge from the last point back to the first is
            ' tested and an open list behaves as closed. A closed list only adds a zero-length
            ' edge.
            For i As Integer = 0 To BndPts.Count - 1
                ' One end must be strictly below ChkPnt.Y and the other at or above it. The two Y
                ' values therefore always differ and the division below is never by zero, and
                ' horizontal edges are never counted.
                If (BndPts(i).Y < ChkPnt.Y AndAlso BndPts(j).Y >= ChkPnt.Y) OrElse ((BndPts(j).Y < ChkPnt.Y) AndAlso BndPts(i).Y >= ChkPnt.Y) Then
                    If BndPts(i).X + ((ChkPnt.Y - BndPts(i).Y) / (BndPts(j).Y - BndPts(i).Y)) * (BndPts(j).X - BndPts(i).X) < ChkPnt.X Then
                        Encloses = Not Encloses
                    End If
                End If
                j = i
            Next
        End If
    End Function
    ''' <summary>
    ''' Determines that a set of points can be enclosed inside the boundary of a set of points.
    ''' </summary>
    ''' <param name="OutLst">The closed points.</param>
    ''' <param name="ChkLst">The points to be checked.</param>
    ''' <returns>Returns true if the points can fit inside of the boundary.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Encloses(ByVal OutLst As List(Of Point3d), ByVal ChkLst As List(Of Point3d)) As Boolean
        Encloses = True
        For Each PrcPnt As Point3d In ChkLst
            If Not Encloses(OutLst, PrcPnt) Then
                Encloses = False
                Exit For
            End If
        Next PrcPnt
    End Function
    ''' <summary>
    ''' Determines if the given point is inside of the bounds of a closed set of points.
    ''' Generally speaking it is recommended that you send a closed list as ChkLst.
    ''' </summary>
    ''' <param name="ChkLst"></param>
    ''' <param name="ChkPnt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Encloses(ByVal ChkLst As List(Of Point3d), ByVal ChkPnt As Point3d, ByVal CntEdg As Boolean) As Boolean
        Encloses = False
        Dim BndEnt As Extents3d = Extents(ChkLst)
        Encloses = SupGenMath.PntInPoly(ChkPnt, BndEnt, ChkLst, CntEdg)
    End Function
    <Extension()>
    Public Function Elevations(ByVal ChkLst As List(Of Point3d)) As List(Of Double)
        Elevations = New List(Of Double)(ChkLst.Count)
        For Each FndPnt As Point3d In ChkLst
            Elevations.Add(FndPnt.Z)
        Next FndPnt
    End Function
    ''' <summary>
    ''' returns the list of points with the ends removed, supplemental to ReDim Preserve
    ''' used to find points that are not begin or end points on point strings.
    ''' </summary>
    ''' <param name="PrcPts"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function EndsStriped(ByVal PrcPts As List(Of Point3d)) As List(Of Point3d)
        'ValidLst_20131204_Correct

        EndsStriped = New List(Of Point3d)
        If PrcPts.Count = 2 Then
            ' Two points return the same list instance, with the ends not removed. Fewer than two
            ' points return an empty list.
            EndsStriped = PrcPts
        ElseIf PrcPts.Count > 2 Then
            For x As Integer = 1 To PrcPts.Count - 2
                EndsStriped.Add(PrcPts(x))
            Next
        End If
    End Function
    <Extension()>
    Public Function EndsWith(ByVal PntLst As List(Of Point3d), ByVal ChkPnt As Point3d) As Boolean
        If PntLst.Count > 0 Then
            ' Uses exact Point3d equality.
            Return PntLst(PntLst.Count - 1).Equals(ChkPnt)
        Else
            Return False
        End If
    End Function

    <Extension()>
    Public Function Extents(ByVal ChkLst As List(Of Point3d)) As Extents3d
        Extents = New Extents3d()
        For Each PrcPnt As Point3d In ChkLst
            Extents.AddPoint(PrcPnt)
        Next PrcPnt
    End Function
    <Extension()>
    Public Function First(ByVal ChkLst As List(Of Point3d)) As Point3d
        First = ChkLst(0)
    End Function
    ''' <summary>
    ''' Modifies a collection of 3dPoints to have no elevation value by flattening it to the set elvation.
    ''' </summary>
    ''' <param name="ChkPts">The list of points to modify.</param>
    ''' <param name="NewElv">The elevation to flatten it to.</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub Flatten(ByRef ChkPts As List(Of Point3d), Optional ByVal NewElv As Double = 0.0)
        Dim NewPts As New List(Of Point3d)
        For Each PrcPnt As Point3d In ChkPts
            NewPts.Add(New Point3d(PrcPnt.X, PrcPnt.Y, NewElv))
        Next
        ' The caller's variable is pointed at a new list; other references to the old list keep
        ' the old points.
        ChkPts = New List(Of Point3d)(NewPts.ToArray)
    End Sub
    ''' <summary>
    ''' Returns the collection of 3d points transformed with its elevation set to a desired elevation.
    ''' </summary>
    ''' <param name="PrcPts">The collection of 3dPoints to be flattend.</param>
    ''' <param name="NewElv">The elevation to change all of the points to.</param>
    ''' <returns>A collection of points at the set elevation.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Flattened(ByVal PrcPts As List(Of Point3d), Optional ByVal NewElv As Double = 0.0) As List(Of Point3d)
        'ValidLst_20131204_Correct

        Flattened = New List(Of Point3d)
        For Each PrcPnt As Point3d In PrcPts
            Flattened.Add(New Point3d(PrcPnt.X, PrcPnt.Y, NewElv))
        Next PrcPnt
    End Function
    ''' <summary>
    '''     Sets the elevations of the points to an even grade between the start and end points.
    ''' </summary>
    ''' <returns>True when the grading is done.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function GradeAll(ByRef PrcLst As List(Of Point3d), Optional ByVal BegIdx As Integer = 0, Optional ByVal EndIdx As Integer = -1) As Boolean
        ''         + The elevation difference variable represents the difference between the start and end of the summation of elevations.
        ''              If the intervals of elevation between the the points are .50 feet and there are six gaps; (.50 * 6) the Df = 3.00.
        ''         + The Dist variable represents the length of the entire line from start to end.

        Dim YValOld, YValDif, DisPnt, DisCum, DisAll, PntPer, PntDif, YValNew As Double
        Dim Indx As Integer
        ' An EndIdx of -1 means the last index of the list.
        EndIdx = IIf(EndIdx = -1, PrcLst.Count - 1, EndIdx)
        YValOld = PrcLst(BegIdx).Z
        YValDif = PrcLst(EndIdx).Z - YValOld
        DisAll = 0.0 'Initialize Variable

        For Indx = BegIdx To EndIdx - 1
            DisAll += SupGenMath.Distance(PrcLst(Indx), PrcLst(Indx + 1), False)
        Next

        DisCum = 0.0

        ' Only BegIdx through EndIdx-1 are rewritten. The EndIdx point keeps its elevation, and
        ' the BegIdx point gets its own elevation back. Example: three points 30 and 70 apart in
        ' plan, with Z 10 and 20 at the ends, give the middle point 10 + 10 * 30 / 100 = 13.
        For Indx = BegIdx To EndIdx - 1
            ' DisAll is 0 when every point in the range shares X and Y, and this division then
            ' gives NaN elevations.
            PntPer = DisCum / DisAll
            PntDif = YValDif * PntPer
            YValNew = YValOld + PntDif
            PrcLst(Indx) = New Point3d(PrcLst(Indx).X, PrcLst(Indx).Y, YValNew)
            ' The distance is taken after the point has been rewritten. This does not matter
            ' because the distance is measured in plan and ignores Z.
            DisCum += SupGenMath.Distance(PrcLst(Indx), PrcLst(Indx + 1), False)
        Next

        Return True 'At the end it was good

    End Function
    ''' <summary>
    '''     Returns the points with the lowest and highest Z elevation.
    ''' </summary>
    ''' <param name="WrkLst">The list to evaluate the high and low points.</param>
    ''' <returns>
    '''     Returns two points: Low and High.
    ''' </returns>
    <Extension()>
    Public Function HighLow(ByVal WrkLst As List(Of Point3d)) As List(Of Point3d)
        ' The sentinels mean an empty list returns (0,0,MaxValue) and (0,0,MinValue), where
        ' MinValue is the most negative Double. Ties keep the first point found.
        Dim PlnLow, PlnHgh As Point3d
        Dim HghLow As List(Of Point3d)
        'Load two points with the setup values of the work list of points.
        PlnLow = New Point3d(0.0, 0.0, Double.MaxValue)
        PlnHgh = New Point3d(0.0, 0.0, Double.MinValue)
        'Find Highest and lowest points from the supplied array.
        For Each LokPnt As Point3d In WrkLst
            'Find low elevation and save it
            If LokPnt.Z < PlnLow.Z Then
                PlnLow = LokPnt
            End If
            'Find high elevation and save it
            If LokPnt.Z > PlnHgh.Z Then
                PlnHgh = LokPnt
            End If
        Next
        HghLow = New List(Of Point3d)
        HghLow.Add(PlnLow)
        HghLow.Add(PlnHgh)
        Return HghLow
    End Function
    ''' <summary>
    ''' Calculates the hull for a given set of 3D points using their 2D projection (X and Y only).
    ''' </summary>
    ''' <param name="PntLst">The points</param>
    ''' <returns> An List(Of Point3d) starting with the initial point followed by the hull points.</returns>
    ''' <remarks>   2018-05-18. </remarks>
    <Extension()>
    Public Function HullGraham(ByVal PntLst As List(Of Point3d)) As List(Of Point3d)
        Dim IntPnt As Point3d
        Dim ConPnt As List(Of Point3d)
        ' Points inside the quadrilateral of the four diagonal extremes cannot be hull corners, so
        ' they are dropped before the walk. Encloses returns False for a boundary vertex, so the
        ' four corner points themselves survive RemoveInside.
        Dim PntCol As List(Of Point3d) = PntLst.InteriorPts().Closed(True)

        Dim NewCnt As List(Of Point3d) = PntLst.RemoveInside(PntCol)

        ' The walk starts at the lowest Y, with ties broken by the lowest X; such a point is
        ' always on the hull. An empty list throws here.
        IntPnt = NewCnt.Item(0)
        For Each CurPnt As Point3d In NewCnt
            If CurPnt.Y < IntPnt.Y OrElse (CurPnt.Y = IntPnt.Y AndAlso CurPnt.X < IntPnt.X) Then
                IntPnt = CurPnt
            End If
        Next

        Dim HulCrn As Double = 0.0

        ConPnt = New List(Of Point3d)
        'Add initial point to convex instance list
        ConPnt.Add(IntPnt)
        'Remove initial point from insances list
        NewCnt.Remove(IntPnt)

        Do
            IntPnt = NewCnt.Item(0)

            Dim OldAng As Double = 3600.0

            For Each NexCrn As Point3d In NewCnt

                ' The hull walk compares directions between points at full precision.
                Dim CntCrn As Double = HullAngle(ConPnt.Item(ConPnt.Count - 1).X,
                                                 ConPnt.Item(ConPnt.Count - 1).Y,
                                                      NexCrn.X,
                                                      NexCrn.Y)
                ' HulCrn never decreases. Each new corner is therefore the candidate with the
                ' smallest direction that is not behind the previous one, which wraps
                ' counterclockwise from the lowest point.
                If CntCrn >= HulCrn AndAlso OldAng > CntCrn Then
                    OldAng = CntCrn
                    IntPnt = NexCrn
                End If
            Next

            Dim TstAng As Double = HullAngle(ConPnt.Item(ConPnt.Count - 1).X,
                                             ConPnt.Item(ConPnt.Count - 1).Y,
                                             ConPnt.Item(0).X,
                                             ConPnt.Item(0).Y)

            ' The walk stops when returning to the start point is at least as good as the best
            ' remaining candidate. This closes the hull without adding the start point a second
            ' time.
            If TstAng >= HulCrn AndAlso OldAng >= TstAng Then
                Exit Do
            End If

            'Add the found point to convex instance list
            ConPnt.Add(IntPnt)
            'Remove the found point from insances list
            NewCnt.Remove(IntPnt)
            HulCrn = OldAng
        Loop While NewCnt.Count <> 0

        Return ConPnt
    End Function
    ''' <summary>
    ''' Produces the convex hull of a set of points using the wrapper algorithm also known as Gift Wrapping.
    ''' </summary>
    ''' <param name="PntLst">The list to test for a hull. A convex hull is the smallest set of points that can form a bound around all of the points.</param>
    ''' <returns>Returns a list of points that form an area as the exterior boundary that would fully enclose every point in the set.</returns>
    <Extension()>
    Public Function HullJarvis(ByVal PntLst As List(Of Point3d)) As List(Of Point3d)
        Dim IniPnt As Point3d
        Dim DirCol As List(Of Point3d)

        Dim ExlSgm As Boolean = False
        Dim VrtIdx As Integer = 0

        'First create interior points not possible of being part of the hull.
        DirCol = PntLst.InteriorPts().Closed(True)
        'Redefine the work list as the list of Hull constrained points.
        Dim NewCnt As List(Of Point3d) = PntLst.RemoveInside(DirCol)
        'Setup the list for qualified points.


        DirCol = New List(Of Point3d)
        'Start with the leftmost point which will always be on the hull.
        IniPnt = New Point3d
        ' Keeps the point with the smallest X; ties keep the first one found.
        Dim YMax As Double = Double.MaxValue
        For Each CurPnt As Point3d In NewCnt
            If CurPnt.X < YMax Then
                YMax = CurPnt.X
                IniPnt = CurPnt
            End If
        Next
        'Enter loop until condition exit.

        ExlSgm = False
        DirCol.Add(IniPnt)

        'Repeat as long as:
        '    No points are excluded based on being inside the hull.
        '    The line is unclosed.
        '    There are no more points that are not in the exclusion zone.

        VrtIdx = 0
        ' The reference direction for the first turn is a point 1 unit from the start at azimuth
        ' 0.
        Dim ClsPnt As Point3d = SupGenMath.PntPolar(DirCol(DirCol.Count - 1), 0.0, 1.0, Double.MinValue)

        Do

            'This is the variable that resets the search. If the process cannot find a node then this will reset the search.
            VrtIdx = -1

            Dim Angle1 As Double = 0.0
            Dim Angle2 As Double = 360.0

            For StpVar As Integer = 0 To NewCnt.Count - 1

                ' The current corner and the reference point are skipped as candidates.
                If SupGenMath.PntEqual(NewCnt(StpVar), DirCol(DirCol.Count - 1), False, 0.00000001) OrElse
                   SupGenMath.PntEqual(NewCnt(StpVar), ClsPnt, False, 0.00000001) Then Continue For

                Angle1 = SupGenMath.Angle3P(DirCol(DirCol.Count - 1), ClsPnt, NewCnt(StpVar), True)
                If Angle1 < Angle2 Then
                    Angle2 = Angle1
                    VrtIdx = StpVar
                End If
            Next
            ' The walk ends when no candidate is found or the best candidate is the start point,
            ' compared in 3D.
            If VrtIdx > -1 Then
                'Check closure.
                If Not SupGenMath.PntEqual(NewCnt(VrtIdx), DirCol(0), True, 0.00000001) Then
                    ClsPnt = DirCol(DirCol.Count - 1)
                    DirCol.Add(NewCnt(VrtIdx))
                Else
                    ExlSgm = True
                End If
            Else
                ExlSgm = True
            End If
        Loop Until ExlSgm = True
        Return DirCol
    End Function
    <Extension()>
    Public Function IndexOf(ByVal ChkLst As List(Of Point3d), ByVal FndPnt As Point2d) As Integer
        IndexOf = -1
        For Idx As Integer = 0 To ChkLst.Count - 1
            ' Matches on X and Y only and returns the first match.
            If SupGenDouble.FuzzEqual(ChkLst(Idx).X, FndPnt.X, 0.00000001) Then
                If SupGenDouble.FuzzEqual(ChkLst(Idx).Y, FndPnt.Y, 0.00000001) Then
                    IndexOf = Idx
                    Exit For
                End If
            End If
        Next Idx
    End Function
    ''' <summary>
    '''     Finds an insertion point for a point to be inserted into a list of points that dont exist within a list of points. 
    '''     Useful when creating graded shot strings using overlaying points and change grade routines.
    ''' </summary>
    ''' <param name="ChkPts">The list of points to for an insertion point on. [Changes the List Object] Use by reference variable.</param>
    ''' <param name="InsPnt">The point to be inserted into the list of points.</param>
    ''' <returns></returns>
    <Extension()>
    Public Function InsertOnline(ByRef ChkPts As List(Of Point3d), ByVal InsPnt As Point3d) As Boolean
        InsertOnline = False
        For Idx As Integer = 0 To ChkPts.Count - 2
            Dim PriDir As Double = SupGenMath.Azimuth(ChkPts(Idx + 0), ChkPts(Idx + 1))
            Dim PriDis As Double = SupGenMath.Distance(ChkPts(Idx + 0), ChkPts(Idx + 1), False)

            Dim SecDir As Double = SupGenMath.Azimuth(ChkPts(Idx + 0), InsPnt)
            Dim SecDis As Double = SupGenMath.Distance(ChkPts(Idx + 0), InsPnt, False)
            ' InsPnt is inserted after the first segment whose start sees it in the segment's own
            ' direction (azimuth within 0.0001) and nearer than the segment's end. Only that first
            ' match is used, and the caller's list is changed.
            If SupGenDouble.FuzzEqual(PriDir, SecDir, 0.0001) And SecDis < PriDis Then
                ChkPts.Insert(Idx + 1, InsPnt)
                InsertOnline = True
                Exit For
            End If
        Next Idx
    End Function
    <Extension()>
    Public Function InteriorPts(ByVal PntLst As List(Of Point3d)) As List(Of Point3d)
        'ValidLst_20131220
        'Array of 4 points, List of 4 points.
        Dim MinSum As Point3d = PntLst(0)
        Dim MaxDif As Point3d = PntLst(0)
        Dim MinDif As Point3d = PntLst(0)
        Dim MaxSum As Point3d = PntLst(0)
        ' Finds four extremes: the smallest X+Y, the largest X-Y, the largest Y-X and the largest
        ' X+Y. They are returned in that quadrilateral's order NW, SW, SE, NE, and any point
        ' strictly inside it is interior to the hull. An empty list throws.
        For Each PrcPnt As Point3d In PntLst
            ''Southwest
            If -PrcPnt.X - PrcPnt.Y > -MinSum.X - MinSum.Y Then
                MinSum = PrcPnt
            End If
            ''Southeast
            If PrcPnt.X - PrcPnt.Y > MaxDif.X - MaxDif.Y Then
                MaxDif = PrcPnt
            End If
            ''Northwest
            If -PrcPnt.X + PrcPnt.Y > -MinDif.X + MinDif.Y Then
                MinDif = PrcPnt
            End If
            ''Northeast
            If (PrcPnt.X + PrcPnt.Y) > (MaxSum.X + MaxSum.Y) Then
                MaxSum = PrcPnt
            End If
        Next
        Dim BndPnt(3) As Point3d
        BndPnt(0) = MinDif
        BndPnt(1) = MinSum
        BndPnt(2) = MaxDif
        BndPnt(3) = MaxSum
        Return New List(Of Point3d)(BndPnt)
    End Function
    <Extension()>
    Public Function InteriorExt(ByVal PntLst As List(Of Point3d)) As Extents3d
        'ValidLst_20131220
        'Array of 4 points, List of 4 points.
        Dim IntPts As List(Of Point3d) = PntLst.InteriorPts()
        Dim MinX, MinY, MaxX, MaxY As Double
        ' For each side of the box, the inner of the two candidate extremes is taken. Z is set to
        ' 0.
        MinX = IntPts(1).X
        MinY = IntPts(1).Y
        MaxX = IntPts(2).X
        If MinY < IntPts(2).Y Then MinY = IntPts(2).Y
        If MaxX > IntPts(3).X Then MaxX = IntPts(3).X
        MaxY = IntPts(3).Y
        If MinX < IntPts(0).X Then MinX = IntPts(0).X
        If MaxY > IntPts(0).Y Then MaxY = IntPts(0).Y
        InteriorExt = New Extents3d(New Point3d(MinX, MinY, 0.0), New Point3d(MaxX, MaxY, 0.0))
    End Function
    ''' <summary>
    ''' returns the list of points that have been intersected with a segment of line.
    ''' </summary>
    ''' <param name="ChkLst">The points to check for an intersection.</param>
    ''' <param name="PriPnt">The beginning point of the line.</param>
    ''' <param name="SecPnt">The ending point of the line.</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Intersects(ByVal ChkLst As List(Of Point3d), ByVal PriPnt As Point3d, ByVal SecPnt As Point3d) As List(Of Point3d)
        Dim IntPnt As Point3d = Nothing

        Dim PrcPnt As New List(Of Point3d)
        Dim IntCod As Integer
        Dim AllInt As New List(Of Integer)(New Integer() {
            PntIntTypDir.Fragmented,
            PntIntTypDir.Over,
            PntIntTypDir.Within
        })

        For idx As Integer = 0 To ChkLst.Count - 2
            IntCod = SupGenMath.PntIntDirDir(PriPnt, SecPnt, ChkLst(idx), ChkLst(idx + 1), IntPnt)
            If AllInt.Contains(IntCod) Then
                ' Duplicate intersection points are skipped by exact equality.
                If Not PrcPnt.Contains(IntPnt) Then PrcPnt.Add(IntPnt)
            End If
        Next idx
        Intersects = PrcPnt

    End Function

    <Extension()>
    Public Function IsClosed(ByVal ChkLst As List(Of Point3d)) As Boolean
        IsClosed = SupGenMath.PntEqual(ChkLst(ChkLst.Count - 1), ChkLst(0), False, 0.00000001)
    End Function
    ''' <summary>
    ''' Evaluates if the elvation value is the same for every point in the list.
    ''' </summary>
    ''' <param name="ChkLst">The list to check.</param>
    ''' <param name="RndDec">Round decimal option the number of decimals to test. To round to the thousandths, enter 3 for number of decimals.</param>
    ''' <returns>True if all points are of the same elevation.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IsFlat(ByVal ChkLst As List(Of Point3d), Optional ByVal RndDec As Integer = -1) As Boolean
        'ValidLst_20131204_Correct

        IsFlat = True
        If ChkLst.Count > 1 Then
            ' With -1, elevations are compared exactly; otherwise they are compared after rounding
            ' to RndDec decimals. Fewer than two points count as flat.
            If RndDec = -1 Then
                Dim RefPnt As Double = ChkLst.First.Z
                For Each PrcPnt As Point3d In ChkLst
                    If Math.Abs(PrcPnt.Z - RefPnt) > 0 Then
                        IsFlat = False
                        Exit For
                    End If
                Next PrcPnt
            Else
                Dim RefPnt As Double = SupGenDouble.RoundTo(ChkLst.First.Z, RndDec)
                For Each PrcPnt As Point3d In ChkLst
                    If Math.Abs(SupGenDouble.RoundTo(PrcPnt.Z, RndDec) - RefPnt) > 0 Then
                        IsFlat = False
                        Exit For
                    End If
                Next PrcPnt
            End If
        End If
    End Function
    <Extension()>
    Public Function Last(ByVal ChkLst As List(Of Point3d)) As Point3d
        Last = ChkLst(ChkLst.Count - 1)
    End Function
    ''' <summary>
    '''     Calculates the summation of all point to point distances. Measures 3D distance when SlpDis is True.
    ''' </summary>
    ''' <param name="ChkLst"></param>
    ''' <param name="SlpDis"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function Length(ByVal ChkLst As List(Of Point3d), Optional ByVal SlpDis As Boolean = False) As Double
        Length = 0.0
        If ChkLst.Count > 1 Then
            For Idx As Integer = 0 To ChkLst.Count - 2
                ' With SlpDis True each leg is measured in 3D; otherwise in plan.
                Length += DistanceTo(ChkLst(Idx), ChkLst(Idx + 1), SlpDis)
            Next
        End If
    End Function
    ''' <summary>
    ''' Returns a new list of points moved by an offset vector.
    ''' </summary>
    ''' <param name="PrcPts">The points to be moved.</param>
    ''' <param name="OfsVec">The offset vector.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Moved(ByVal PrcPts As List(Of Point3d), ByVal OfsVec As Vector3d) As List(Of Point3d)
        'ValidLst_20131204_Correct

        Moved = New List(Of Point3d)
        For Each PrcPnt As Point3d In PrcPts
            Moved.Add(PrcPnt.Add(OfsVec))
        Next PrcPnt
    End Function
    <Extension()>
    Public Function Opened(ByVal ChkLst As List(Of Point3d)) As List(Of Point3d)
        'ValidLst_20131204_Correct

        Opened = New List(Of Point3d)(ChkLst.ToArray)
        If SupGenMath.PntEqual(Opened.Item(Opened.Count - 1), Opened.Item(0), False, 0.00000001) Then
            Opened.RemoveAt(Opened.Count - 1)
        End If
    End Function
    ''' <summary>
    '''     Orders the points to form a sequential space based on spatial proximity.
    ''' </summary>
    ''' <param name="ChkPts">The list of points to order. This list cannot be returned it is modified itself. [Key Object]</param>
    ''' <returns>Returns the ordered list of points.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Ordered(ByRef ChkPts As List(Of Point3d)) As List(Of Point3d)
        Ordered = New List(Of Point3d)
        ' An empty list throws here. The first point seeds the chain and is removed from the
        ' caller's list.
        Dim WrkPnt As Point3d = ChkPts(0)
        Ordered.Add(WrkPnt)
        ChkPts.Remove(WrkPnt)
        Dim SelInx As Integer
        Dim SelPnt As Point3d
        Dim SelDis1, SelDis2, TmpDis As Double
        ' Greedy chaining: each pass takes the remaining point nearest to either end of the chain
        ' and attaches it at that end. A tie between head and tail goes to the tail. The caller's
        ' list is empty when the loop ends.
        Do While ChkPts.Count > 0
            SelInx = 0
            SelPnt = Nothing
            SelDis1 = Double.MaxValue
            For Each PrcPnt As Point3d In ChkPts
                TmpDis = PrcPnt.DistanceTo(Ordered(0), False)
                SelDis2 = PrcPnt.DistanceTo(Ordered(Ordered.Count - 1), False)
                If TmpDis < SelDis2 Then
                    If TmpDis < SelDis1 Then
                        SelInx = -1
                        SelPnt = PrcPnt
                        SelDis1 = TmpDis
                    End If
                Else
                    If SelDis2 < SelDis1 Then
                        SelInx = 1
                        SelPnt = PrcPnt
                        SelDis1 = SelDis2
                    End If
                End If
            Next
            If SelInx = -1 Then
                Ordered.Insert(0, SelPnt)
            Else
                Ordered.Add(SelPnt)
            End If
            ChkPts.Remove(SelPnt)
        Loop
    End Function
    <Extension()>
    Public Sub PurgeDups(ByRef ChkPts As List(Of Point3d), Optional ByVal KepOrd As Boolean = False)
        If ChkPts.Count > 1 Then
            Dim XYZ As New List(Of Point3d)(ChkPts)
            ' Sorts a copy by X then Y. The caller's list is replaced only when the pass below
            ' drops something.
            XYZ.Sort(AddressOf Point3dByXY)
            Dim SrtPnt As New List(Of Point3d)({XYZ(0)})
            Dim OldPnt As Point3d = SrtPnt(0)
            For Each WrkPnt As Point3d In XYZ
                If Not WrkPnt.Equals(OldPnt) Then
                    SrtPnt.Add(WrkPnt)
                    OldPnt = WrkPnt
                End If
            Next WrkPnt
            If SrtPnt.Count < XYZ.Count Then
                If KepOrd Then
                    Dim OrdLst As New List(Of Point3d)(SrtPnt.Count)
                    For Each PrcPnt As Point3d In ChkPts
                        If Not OrdLst.Contains(PrcPnt) Then
                            OrdLst.Add(PrcPnt)
                        End If
                    Next PrcPnt
                    ChkPts = OrdLst
                Else
                    ChkPts = SrtPnt
                End If
            End If
        End If
    End Sub
    <Extension()>
    Public Sub PurgeSequential(ByRef ChkPts As List(Of Point3d))
        If ChkPts.Count > 1 Then
            Dim SrtLst As New List(Of Point3d)
            SrtLst.Add(ChkPts(0))
            For Each PrcPnt As Point3d In ChkPts
                ' Only consecutive repeats are removed; equal points further apart stay.
                If Not PrcPnt.Equals(SrtLst(SrtLst.Count - 1)) Then
                    SrtLst.Add(PrcPnt)
                End If
            Next PrcPnt
            ChkPts = SrtLst
        End If
    End Sub
    <Extension()>
    Public Sub PurgeZero(ByRef ChkPts As List(Of Point3d))
        'ValidLst_20131204_Correct

        If ChkPts.Count > 0 Then
            Dim NewPts As New List(Of Point3d)
            For Each PrcPnt As Point3d In ChkPts
                ' Only points with Z exactly 0 are dropped.
                If Not PrcPnt.Z.Equals(0.0) Then
                    NewPts.Add(PrcPnt)
                End If
            Next
            ChkPts = NewPts
        End If
    End Sub
    ''' <summary>
    ''' Removes points that deal with in line points in a list of random points.
    ''' remove points at -180/+180 degrees of bearing to the other points around them.
    ''' </summary>
    ''' <param name="PntLst">The prime list of random points that are not order for a sequence.</param>
    ''' <param name="SavLst">A subset of the prime list, that are deemed important by their existance in the other list.</param>
    ''' <returns></returns>
    <Extension()>
    Public Function RemoveInline(ByVal PntLst As List(Of Point3d), Optional ByVal SavLst As List(Of Point3d) = Nothing) As List(Of Point3d)
        RemoveInline = New List(Of Point3d)
        Dim BakPnt, FwdPnt As Double
        Dim Angdif As Double
        'Test for the normality of the line between the preceding and succeding points
        For Idx As Integer = 0 To PntLst.Count - 1
            ' The first and last points are always kept.
            If (Idx = 0) Or Idx = PntLst.Count - 1 Then
                RemoveInline.Add(PntLst(Idx))
            Else
                If SavLst IsNot Nothing AndAlso SavLst.Contains(PntLst(Idx)) Then
                    RemoveInline.Add(PntLst(Idx))
                Else
                    'determine if BakPnt and FwdPnt equal a straight line.
                    BakPnt = SupGenMath.Azimuth(PntLst(Idx), PntLst(Idx - 1))
                    FwdPnt = SupGenMath.Azimuth(PntLst(Idx), PntLst(Idx + 1))

                    Angdif = SupGenMath.AzimuthNormal(SupGenDouble.Add(BakPnt, 180.0))
                    ' Each point is compared with its original neighbors, not with the kept ones.
                    ' Every interior point of a straight run is therefore dropped in one pass, and
                    ' the ends of the run stay.
                    If Not SupGenDouble.FuzzEqual(SupGenMath.AzimuthNormal(SupGenDouble.Add(BakPnt, 180.0)), FwdPnt, 0.00000001) Then
                        RemoveInline.Add(PntLst(Idx))
                    End If
                End If
            End If
        Next
    End Function
    ''' <summary>
    '''     Prune the points of the list that are within the extents.
    ''' </summary>
    ''' <param name="PntLst">The list of points to process.</param>
    ''' <param name="UseExt">The extents to check for.</param>
    ''' <returns>A list of clean points on the outside only.</returns>
    <Extension()>
    Public Function RemoveInside(ByVal PntLst As List(Of Point3d), ByVal UseExt As Extents3d) As List(Of Point3d)
        RemoveInside = New List(Of Point3d)
        For Each CurPnt As Point3d In PntLst
            ' The comparisons are strict, so points on the edges of the box are kept.
            If CurPnt.X > UseExt.MinPoint.X AndAlso CurPnt.X < UseExt.MaxPoint.X AndAlso
                CurPnt.Y < UseExt.MaxPoint.Y AndAlso CurPnt.Y > UseExt.MinPoint.Y Then
            Else
                RemoveInside.Add(CurPnt)
            End If
        Next CurPnt
    End Function
    ''' <summary>
    ''' Prune the points of a list that are inside of a closed boundary list of points.
    ''' </summary>
    ''' <param name="PntLst">The list of points to process.</param>
    ''' <param name="BndLst">The list of closed boundary points to which the list of points are to be cleaned outside of.</param>
    ''' <returns>A list of clean points on the outside only.</returns>
    <Extension()>
    Public Function RemoveInside(ByVal PntLst As List(Of Point3d), ByVal BndLst As List(Of Point3d)) As List(Of Point3d)
        RemoveInside = New List(Of Point3d)
        Dim BndEnt As Extents3d = BndLst.Extents
        ' The cheap extents test runs first. A boundary vertex counts as outside and is kept,
        ' because Encloses returns False within 0.0001 of a vertex.
        Dim LstCls As List(Of Point3d) = BndLst.Closed(True)
        For Each CurPnt As Point3d In PntLst
            If CurPnt.X < BndEnt.MinPoint.X OrElse CurPnt.X > BndEnt.MaxPoint.X OrElse
                CurPnt.Y < BndEnt.MinPoint.Y OrElse CurPnt.Y > BndEnt.MaxPoint.Y OrElse
                Not LstCls.Encloses(CurPnt) Then
                RemoveInside.Add(CurPnt)
            End If
        Next CurPnt
    End Function
    <Extension()>
    Public Function Reversed(ByVal PrcPts As List(Of Point3d)) As List(Of Point3d)
        'ValidLst_20131204_Correct

        Reversed = New List(Of Point3d)(PrcPts.ToArray)
        Reversed.Reverse()
    End Function
    <Extension()>
    Public Function Rotated(ByVal PrcPts As List(Of Point3d), ByVal BasPnt As Point3d, ByVal RotAng As Double) As List(Of Point3d)
        'ValidLst_20131204_Correct

        Rotated = New List(Of Point3d)
        Dim WrkPnt As Point3d
        Dim PntAzm As Double
        For Each CurPnt As Point3d In PrcPts
            PntAzm = SupGenMath.Azimuth(BasPnt, CurPnt)
            ' Each point keeps its own elevation and its plan distance from BasPnt.
            WrkPnt = SupGenMath.PntPolar(BasPnt, PntAzm + RotAng, BasPnt.DistanceTo(CurPnt, False), CurPnt.Z)
            Rotated.Add(WrkPnt)
        Next CurPnt
    End Function
    ''' <summary>
    ''' Returns a list of 3dPoints with its components rounded by the coded number of decimal places.
    ''' </summary>
    ''' <param name="PrcPts">The list of 3dPoints to round.</param>
    ''' <param name="NumDec">The number of decimals to round to.</param>
    ''' <returns>A list of 3dPoints.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Rounded(ByVal PrcPts As List(Of Point3d), Optional ByVal NumDec As Integer = 2) As List(Of Point3d)
        'ValidLst_20131204_Correct

        Rounded = New List(Of Point3d)
        For Each PrcPnt As Point3d In PrcPts
            Rounded.Add(New Point3d(Math.Round(PrcPnt.X, NumDec), Math.Round(PrcPnt.Y, NumDec), Math.Round(PrcPnt.Z, NumDec)))
        Next
    End Function
    <Extension()>
    Public Sub Save(ByRef PntLst As List(Of Point3d), ByVal FilNam As String)
        ' The False argument overwrites any existing file, and the text is written as ASCII.
        Using WrtFil As New System.IO.StreamWriter(FilNam, False, System.Text.Encoding.ASCII)
            For Each CurPnt As Point3d In PntLst
                WrtFil.WriteLine("{0},{1},{2}", CurPnt.X, CurPnt.Y, CurPnt.Z)
            Next
            WrtFil.Close()
        End Using
    End Sub
    <Extension()>
    Public Function Scaled(ByVal PrcPts As List(Of Point3d), ByVal SclFac As Double) As List(Of Point3d)
        'ValidLst_20131204_Correct

        Scaled = New List(Of Point3d)
        For Each PrcPnt As Point3d In PrcPts
            Scaled.Add(PrcPnt.ScaleBy(SclFac, New Point3d))
        Next PrcPnt
    End Function
    ''' <summary>
    ''' Modifies a list of 3d points by changing its elevation.
    ''' </summary>
    ''' <param name="ChkPts">The points to change the elevation of.</param>
    ''' <param name="SetVal">They value to set all of the points to.</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub SetElevation(ByRef ChkPts As List(Of Point3d), ByVal SetVal As Double)
        Dim NewPts As New List(Of Point3d)(ChkPts.Count)
        For Each PrcPnt As Point3d In ChkPts
            Dim WrkPnt As New Point3d(PrcPnt.X, PrcPnt.Y, SetVal)
            NewPts.Add(WrkPnt)
        Next
        ChkPts = NewPts
    End Sub
    ''' <summary>
    '''     Sorts the list of points by their distance from a point.
    ''' </summary>
    ''' <param name="OrgPts"></param>
    ''' <param name="NeaOrg"></param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub SortByDist(ByRef OrgPts As List(Of Point3d), ByVal NeaOrg As Point3d)
        ''List Form
        Dim NewLst As New List(Of Point3d)
        Do While OrgPts.Count > 0
            Dim RecDis As Double = Double.MaxValue
            Dim TmpDis As Double
            Dim RecPnt As New Point3d
            ' Uses plan distance. Ties keep the earlier point, and the caller's list is emptied
            ' and then replaced.
            For Each UsePnt As Point3d In OrgPts
                TmpDis = NeaOrg.DistanceTo(UsePnt, False)
                If TmpDis < RecDis Then
                    RecPnt = UsePnt
                    RecDis = TmpDis
                End If
            Next
            NewLst.Add(RecPnt)
            OrgPts.Remove(RecPnt)
        Loop
        OrgPts = NewLst
    End Sub
    <Extension()>
    Public Function StartsWith(ByVal PntLst As List(Of Point3d), ByVal ChkPnt As Point3d) As Boolean
        If PntLst.Count > 0 Then
            Return PntLst(0).Equals(ChkPnt)
        Else
            Return False
        End If
    End Function
    ''' <summary>
    '''     Returns a list of points without elevation.
    ''' </summary>
    ''' <param name="ChkLst"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function To2D(ByVal ChkLst As List(Of Point3d)) As List(Of Point2d)
        To2D = New List(Of Point2d)
        For Each CnvPnt As Point3d In ChkLst
            To2D.Add(New Point2d(CnvPnt.X, CnvPnt.Y))
        Next CnvPnt
    End Function
    ''' <summary>
    ''' Creates a new polyline entity:
    '''     if all points share one elevation: Polyline
    '''     otherwise: Polyline3d
    ''' </summary>
    ''' <param name="PntLst">The points of the polyline.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ToPolyline(ByVal PntLst As List(Of Point3d)) As Entity
        ''PLine 2D must be coplanar (one Z).

        Dim Clsd As Boolean = False

        ' The closing point is removed from a copy of the list, and Closed is set in its place.
        If PntLst(PntLst.Count - 1).Equals(PntLst(0)) Then
            PntLst = New List(Of Point3d)(PntLst)
            PntLst.RemoveAt(PntLst.Count - 1)
            Clsd = True
        End If

        ' A 2D Polyline holds a single elevation, taken from the first point, so only flat lists
        ' can use it.
        If PntLst.IsFlat() Then
            Dim Prln As New Polyline(PntLst.Count)
            Prln.SetDatabaseDefaults()
            For Indx As Integer = 0 To PntLst.Count - 1
                Prln.AddVertexAt(Indx, PntLst(Indx).To2D(), 0.0, 0.0, 0.0)
            Next Indx
            Prln.Elevation = PntLst(0).Z
            Prln.Closed = Clsd
            Return Prln
        Else
            Dim Prln As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PntLst), Clsd)
            Prln.SetDatabaseDefaults()
            Return Prln
        End If
    End Function
    <Extension()>
    Public Sub Weed(ByRef PntLst As List(Of Point3d), ByVal DefAng As Double, ByVal MinDis As Double, ByVal MaxDis As Double)
        'Purpose -- Remove similar shots along a line roll to leave only definitive representative shots along that line.
        'Any points in the specified CAD collection will be rewritten, each time using the same points, points not included are stripped.

        '//////////////////////////////////////
        'MinDis:    5.0
        'MaxDis:    40.0

        'LinDist    Chk Description     LinAngDif   MinDisChk   MaxDisChk   Results to save line
        '-----------------------------------------------------------------------------------------
        '   4.5     f   very short distance of same line =   N/A -> skip    f   N/A      f   N/A     N   N/A
        '  12.0     f   short distance of same line =        t   f -> skip    f   N/A      t   t       Y   Save
        '  25.0     f   ok distance of same line =           t   f -> skip    t   t       N/A         Y   Save 
        '   6.0     f   close distance but change of line =  f   t    -> save    t   t       N/A         Y   Save
        '  51.0     f   just saved but short of a new line = t   (t)           t   N/A     f   N/A     N   N/A
        ' 100.0     f   far off but continuous on new line  t   (t)           t   N/A     f   N/A     N   N/A

        Dim OldAng As Double
        Dim NewPnt As New List(Of Point3d)
        NewPnt.Add(PntLst(0))
        Dim NewDif, AngDif As Double
        For Itm As Long = 1 To PntLst.Count - 1
            ' Here NewDif holds an azimuth and AngDif a distance. Both are measured from the last
            ' kept point, not from the previous input point.
            NewDif = SupGenMath.Azimuth(NewPnt(NewPnt.Count - 1), PntLst(Itm))
            AngDif = NewPnt(NewPnt.Count - 1).DistanceTo(PntLst(Itm), False)
            ' A change of direction of at least DefAng keeps the point once it is at least MinDis
            ' from the last kept point. On an unchanged direction a point is kept only at MaxDis
            ' or more. OldAng starts at 0.
            If Math.Min(Math.Abs(NewDif - OldAng) Mod 360.0, 360.0 - Math.Abs(NewDif - OldAng) Mod 360.0) >= DefAng Then
                If AngDif >= MinDis Then
                    NewPnt.Add(PntLst(Itm))
                    OldAng = NewDif
                End If
            Else
                If AngDif >= MaxDis Then
                    NewPnt.Add(PntLst(Itm))
                    OldAng = NewDif
                End If
            End If
        Next Itm
        'Ensure the last point of every point layer is assigned so transit down the road can make sense.
        If Not SupGenMath.PntEqual(NewPnt(NewPnt.Count - 1), PntLst(PntLst.Count - 1), True, 0.00000001) Then
            NewPnt.Add(PntLst(PntLst.Count - 1))
        End If

        'If all points are kept then this is false
        If NewPnt.Count < PntLst.Count Then PntLst = NewPnt
    End Sub
#End Region
#Region "SupExtPoint3d.Functions.Array2Point, Point2Array, Point3dByXXX, IndexOfByXXX, PntArrIndex"
    ''' <summary>
    ''' Creates a 3d point from a standard double array of X, Y and Z value parameters
    ''' </summary>
    ''' <param name="DblArr">The double array to convert</param>
    ''' <returns>A Point3d Structure</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Array2Point(ByVal DblArr() As Double) As Point3d
        Array2Point = New Point3d(DblArr(0), DblArr(1), DblArr(2))
    End Function

    ''' <summary>
    ''' Creates a standard array of doubles in the form of X, Y and Z for a 3D point
    ''' </summary>
    ''' <param name="UsePnt">The point to convert</param>
    ''' <returns>A standard array of doubles</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Point2Array(ByVal UsePnt As Point3d) As Double()
        Point2Array = New Double(2) {UsePnt.X, UsePnt.Y, UsePnt.Z}
    End Function
    ''' <summary>
    '''     Compares two acad points by X then Y
    ''' </summary>
    ''' <param name="PntOne"></param>
    ''' <param name="PntTwo"></param>
    ''' <returns>    
    '''     -1  if the first point is ahead of the second point
    '''     0   if the first point is equal to the second point.
    '''     1   if the first point is behind the second point 
    ''' </returns>
    Public Function Point3dByXY(ByVal PntOne As Point3d, ByVal PntTwo As Point3d) As Integer
        ' Z is ignored, so points that differ only in Z compare as equal.
        If PntOne.X = PntTwo.X AndAlso
           PntOne.Y = PntTwo.Y Then
            Return 0
        ElseIf PntOne.X < PntTwo.X Then
            Return -1
        ElseIf PntOne.X = PntTwo.X AndAlso
               PntOne.Y < PntTwo.Y Then
            Return -1
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    '''     Compares two acad points by Y then X
    ''' </summary>
    ''' <param name="PntOne"></param>
    ''' <param name="PntTwo"></param>
    ''' <returns>
    '''     -1  if the first point is ahead of the second point
    '''     0   if the first point is equal to the second point.
    '''     1   if the first point is behind the second point 
    ''' </returns>
    Public Function Point3dByYX(ByVal PntOne As Point3d, ByVal PntTwo As Point3d) As Integer
        If PntOne.Y = PntTwo.Y AndAlso
           PntOne.X = PntTwo.X Then
            Return 0
        ElseIf PntOne.Y < PntTwo.Y Then
            Return -1
        ElseIf PntOne.Y = PntTwo.Y AndAlso
               PntOne.X < PntTwo.X Then
            Return -1
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    '''     Compares two acad points by Elevation
    ''' </summary>
    ''' <param name="PntOne"></param>
    ''' <param name="PntTwo"></param>
    ''' <returns>    
    '''     -1  if the first point is lower than the second point
    '''     0   if the first point is equal to the second point.
    '''     1   if the first point is higher than the second point 
    ''' </returns>
    Public Function Point3dByZ(ByVal PntOne As Point3d, ByVal PntTwo As Point3d) As Integer
        If PntOne.Z = PntTwo.Z Then
            Return 0
        ElseIf PntOne.Z < PntTwo.Z Then
            Return -1
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    '''     Finds the point in the collection of points.
    ''' </summary>
    ''' <param name="ChkPnt">The point used to find the point in the collection of points.</param>
    ''' <param name="ChkPts"></param>
    ''' <param name="PreSrt">
    '''     true if the array is sorted by X, which then a binary search will be used for producing the result.
    '''     false if the array is not sorted, then the search function will iterate through the collection comparing each item with the constraints.
    ''' </param>
    ''' <param name="ConElv">True if the returned index must be at the same elevation as the ChkPnt.</param>
    ''' <param name="BegPos">-1 if the function should search from the beginning of the list of points. Otherwise specify the index to preform the search.</param>
    ''' <param name="EndPos">-1 if the list should be searched to the end of the list of points. Otherwise specify the index for the last search index.</param>
    ''' <returns>Returns the index of the located point in the collection of points.</returns>
    <Extension()>
    Public Function PntArrIndex(ByVal ChkPnt As Point3d, ByVal ChkPts() As Point3d, ByVal PreSrt As Boolean, ByVal ConElv As Boolean, Optional ByVal BegPos As Long = -1, Optional ByVal EndPos As Long = -1) As Long
        'ValidCode_20130107

        Dim Lowp, Uppp, Indx, DifDir As Long
        PntArrIndex = -1
        Lowp = LBound(ChkPts) : Uppp = UBound(ChkPts)
        ' BegPos and EndPos narrow the window that both search modes use.
        If BegPos > -1 Then Lowp = BegPos
        If EndPos > -1 Then Uppp = EndPos

        If PreSrt Then
            ' CLng(True) is -1 in VB, so DifDir is -1 for an array that descends in X and 0 for
            ' one that ascends. Xor with -1 inverts the comparison below, which lets the same
            ' halving work in either direction.
            DifDir = CLng(ChkPts(Lowp).X > ChkPts(Uppp).X)
            'When DifDir = 0 the array ascends in X, when DifDir = -1 it descends
            PntArrIndex = -1

            Do
                'Set the current point index as half of the summation of the start and end index.
                Indx = (Lowp + Uppp) \ 2

                ' Several points can share an X. Once an X match is found, a linear search over
                ' the current window Lowp to Uppp picks out the exact point.
                If Math.Abs(ChkPts(Indx).X - ChkPnt.X) < 0.00000001 Then ''If equal, then base case.
                    ''Take the window found by the binary search and start a sequential search on the points.
                    PntArrIndex = PntArrIndex(ChkPnt, ChkPts, False, ConElv, Lowp, Uppp)
                    Exit Do
                ElseIf (ChkPts(Indx).X < ChkPnt.X) Xor DifDir Then
                    'Use the upper half portion of the array.
                    Lowp = Indx + 1
                Else
                    'Use the lower half portion of the array.
                    Uppp = Indx - 1
                End If
            Loop While Lowp <= Uppp
        Else
            'array not preordered just check each point equally
            For Idx = Lowp To Uppp
                If SupGenMath.PntEqual(ChkPts(Idx), ChkPnt, ConElv, 0.00000001) Then
                    PntArrIndex = Idx
                    Exit For
                End If
            Next Idx
        End If
    End Function
#End Region
#Region "SupExtPoint3d.Functions.PntCoincident, PntElevOnLine, PntIntersects, PntParseStr"
    ''' <summary>
    '''     This is a quick find on intersection of a point on an array of points line
    ''' </summary>
    ''' <param name="PthPts">The points to check against</param>
    ''' <param name="SecBeg">The start of the new line</param>
    ''' <param name="SecEnd">The end of the new line</param>
    ''' <param name="AngFuz">The fuzziness for the insertion of the line.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function PntCoincident(ByVal PthPts As List(Of Point3d), ByVal SecBeg As Point3d, ByVal SecEnd As Point3d, Optional ByVal AngFuz As Double = 0.01) As Boolean
        ''This function only works with 2D lines (coincidental lines that intersect).
        ''It looks for a segment of the path that holds both the starting point and the ending point.
        PntCoincident = False

        Dim IndxP As Integer
        For IndxP = 0 To PthPts.Count - 2
            ' Both ends must lie on the same segment; ends that fall on different segments do not
            ' count.
            If SupGenMath.PntIsOnLine(PthPts(IndxP), PthPts(IndxP + 1), SecBeg, AngFuz) Then
                If SupGenMath.PntIsOnLine(PthPts(IndxP), PthPts(IndxP + 1), SecEnd, AngFuz) Then
                    PntCoincident = True
                    Exit For
                End If
            End If
        Next IndxP
    End Function
    ''' <summary>
    ''' Returns the elevation of a point on the slope of a line
    ''' </summary>
    ''' <param name="BegPnt">The beginning point of a line.</param>
    ''' <param name="EndPnt">The ending point of a line.</param>
    ''' <param name="ChkPnt">The point to find the elevation of that lays on the slope of the line.</param>
    ''' <returns>The elevation of the point.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function PntElevOnLine(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal ChkPnt As Point3d) As Double
        'divides the distance to the point by the length of the line,
        'then applies that portion of the elevation difference between the points.

        Dim ChkDis, LinDis As Double
        ChkDis = BegPnt.DistanceTo(ChkPnt, False)
        LinDis = BegPnt.DistanceTo(EndPnt, False)
        Dim DifElv As Double = EndPnt.Z - BegPnt.Z

        ' Uses the plan distance from BegPnt without projecting ChkPnt onto the line. Example:
        ' BegPnt Z 100, EndPnt Z 104, line length 40 and ChkPnt 10 from BegPnt give 101. A line of
        ' zero plan length divides by zero.
        PntElevOnLine = BegPnt.Z + ((ChkDis / LinDis) * DifElv)

    End Function
    ''' <summary>
    ''' Tests a line for intersections based on a bounding list of points.
    ''' </summary>
    ''' <param name="BndPts">The boundary points used for the test.</param>
    ''' <param name="BegPnt">The beginning point of the line section.</param>
    ''' <param name="EndPnt">The ending point of the line section.</param>
    ''' <param name="ValInt">If empty then it is set to 1, otherwise it is the filter to match the intersection codes to.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function PntIntersects(ByVal BndPts As List(Of Point3d), ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, Optional ByVal ValInt As List(Of Integer) = Nothing) As List(Of Point3d)
        'TotalPoints: 5 p(0) p(1) p(2) p(3) p(4)
        'TotalSegmts: 4 s(0) s(1) s(2) s(3)
        'This function utilizes all of the points in the boundary point list.
        Dim Pnt1, Pnt2, NewPnt As Point3d
        Dim GndDis, LinDis, ZsElv As Double
        Dim IntCod As Integer
        If ValInt Is Nothing Then
            'Must define
            Dim ValTab() As Integer = {1}
            ValInt = New List(Of Integer)(ValTab)
        End If
        PntIntersects = New List(Of Point3d)
        For PntIdx As Integer = 0 To BndPts.Count - 2
            Pnt1 = BndPts(PntIdx + 0)
            Pnt2 = BndPts(PntIdx + 1)
            NewPnt = New Point3d
            IntCod = SupGenMath.PntIntDirDir(BegPnt, EndPnt, Pnt1, Pnt2, NewPnt)
            If ValInt.Contains(IntCod) Then
                GndDis = SupGenMath.Distance(BegPnt, NewPnt, False)
                LinDis = SupGenMath.Distance(BegPnt, EndPnt, False)
                ' The elevation is interpolated along the test line BegPnt-EndPnt, not along the
                ' boundary. Example: BegPnt Z 50, EndPnt Z 60, line length 20 and a crossing 5
                ' from BegPnt give 52.5.
                ZsElv = BegPnt.Z + (GndDis / LinDis) * (EndPnt.Z - BegPnt.Z)
                PntIntersects.Add(New Point3d(NewPnt.X, NewPnt.Y, ZsElv))
            End If
        Next
    End Function
    ''' <summary>
    ''' Parses a string of points delimited by tabs, line breaks or spaces, as found in plan files or delimited files for
    ''' general application. Generates a list of Point3d structures with data in the order of x,y,z.
    ''' </summary>
    ''' <param name="ChkStr">The string to use for parsing the points from.</param>
    ''' <returns>A list of Point3d structures parsed from the string.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function PntParseStr(ByVal ChkStr As String, Optional ByVal FldOrd As String = "X,Y,Z") As List(Of Point3d)
        'ValidLst_20131204_Correct

        PntParseStr = New List(Of Point3d)
        Dim XdeDel As String = ""
        Dim SptVal As New List(Of String) From {vbTab, vbCrLf, " "}

        ' Only the first delimiter found is used, checked in the order tab, CRLF, space. A string
        ' that mixes delimiters is split on that one alone.
        For Each ChkSpt As String In SptVal
            If ChkStr.Contains(ChkSpt) Then
                XdeDel = ChkSpt
                Exit For
            End If
        Next ChkSpt
        If SupExtStrings.IsValid(XdeDel) Then
            ' Runs of the delimiter are collapsed, so repeated spaces or tabs do not yield empty
            ' tokens.
            Do While ChkStr.Contains(XdeDel + XdeDel)
                ChkStr = ChkStr.Replace(XdeDel + XdeDel, XdeDel)
            Loop
            Dim LnsTab As New List(Of String)(ChkStr.Split(XdeDel))
            Dim XndTab As List(Of String)
            For Each PrcStr As String In LnsTab
                ' Tokens without a comma are skipped, so each point must be written as
                ' comma-separated values within one token.
                If PrcStr.Contains(",") Then
                    XndTab = New List(Of String)(PrcStr.Split(","))
                    ' Only the default "X,Y,Z" order is handled; any other FldOrd yields an empty
                    ' list.
                    Select Case FldOrd
                        Case "X,Y,Z"
                            Dim XndVal As Double = SupExtStrings.ToDouble(SupExtStrings.StripAlpha(XndTab(0), True))
                            Dim YndVal As Double = SupExtStrings.ToDouble(SupExtStrings.StripAlpha(XndTab(1), True))
                            Dim ZndVal As Double
                            ' Z stays 0 when a token holds only two values.
                            If XndTab.Count > 2 Then ZndVal = SupExtStrings.ToDouble(SupExtStrings.StripAlpha(XndTab(2), True))
                            PntParseStr.Add(New Point3d(XndVal, YndVal, ZndVal))
                    End Select
                End If
            Next PrcStr
        End If
    End Function
#End Region
End Module

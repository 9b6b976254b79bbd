Imports System.IO
Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Point3d coordinates cannot be set one at a time, so every change here builds a new Point3d. The
''' ByRef Subs replace the caller's point or list.
''' </summary>
Public Module SupExtPoint3d

    ''' <summary>
    ''' Location of ways to interpret the <see cref="Point3d.Z"/> when <see cref="SetElevByGrade"/>   :
    ''' Degree, Percent, Ratio, and DeltaElev
    ''' </summary>
    Public Enum GradeMethod As Short
        ''' <summary>Consider the value to be an elevation change per degree</summary>
        Degree = 1
        ''' <summary>Consider the value to be an elevation change per hundred-feet</summary>
        Percent
        ''' <summary>Consider the value to be a literal horizontal to vertical change ratio</summary>
        Ratio
        ''' <summary>Consider the value a vertical change</summary>
        Vertical
    End Enum
    ''' <summary>
    ''' Location of ways to determine a <see cref="CentroidMethod"/>   : <b>Simple</b>, <b>Standard</b>.
    ''' </summary>
    Public Enum CentroidMethod As Short
        ''' <summary>Just average the X and Y of the closed polygon points.</summary>
        Average
        ''' <summary>Use the median of all the closed polygon points.</summary>
        Median
        ''' <summary>Centroid calculated on point triangle by triangle basis, includes the Area().</summary>
        Standard
        ''' <summary>Center of the Extents of the points.</summary>
        HalfExtents
        ''' <summary>If the center of the Extents is outside the polygon,
        ''' use the HalfWayTo of the horizontal intersections through it.</summary>
        AlwaysInside
    End Enum
    ''' <summary>
    ''' Find the distance between two points,
    ''' either ignoring, or accounting for, the Z elevation.
    ''' </summary>
    ''' <param name="PriPnt">The first 3D point.</param>
    ''' <param name="SecPnt">The second 3D point.</param>
    ''' <param name="Use3D">Use the Z for the calculation.</param>
    ''' <returns><see cref="[Double]"/> : The distance between the two points.</returns>
    Public Function DistanceTo(ByVal PriPnt As Point3d,
                               ByVal SecPnt As Point3d,
                               ByVal Use3D As Boolean) As Double
        ' (0,0,0) to (3,4,12) gives 5 without Z and 13 with it.
        Dim Distance As Double = 0

        Dim Xdif As Double = SecPnt.X - PriPnt.X
        Dim Ydif As Double = SecPnt.Y - PriPnt.Y
        If Not Use3D Then  '--------------------------------------------Then just use X and Y and ignore Z
            Distance = Math.Sqrt((Ydif * Ydif) + (Xdif * Xdif))
        Else               '-----------------------------------------------------otherwise incorporate the Z as well
            Dim Zdif As Double = SecPnt.Z - PriPnt.Z
            Distance = Math.Sqrt((Ydif * Ydif) + (Xdif * Xdif) + (Zdif * Zdif))
        End If
        Return Distance
    End Function
    ''' <summary>
    ''' Find the distance between two elevations on a 3d line.
    ''' </summary>
    ''' <param name="BegPnt">The <see cref="[Start]"/> point of the line.</param>
    ''' <param name="EndPnt">The <see cref="[End]"/> point of the line.</param>
    ''' <param name="DesElv">The <b>desired elevation</b> to find the horizontal location for.</param>
    ''' <returns><see cref="[Double]"/> : The distance on the line.</returns>
    Public Function DistOnLine(ByVal BegPnt As Point3d,
                               ByVal EndPnt As Point3d,
                               ByVal DesElv As Double) As Double
        ' Z 100 to 110 over 50 with DesElv 104 gives 20. Any result is measured from BegPnt.
        Dim DstVal As Double = 0

        Dim LinDis As Double = DistanceTo(BegPnt, EndPnt, False)
        If EndPnt.Z > BegPnt.Z Then
            ' DesElv equal to either end, outside the range, or on a level line leaves 0, the same
            ' value as a hit at BegPnt.
            If DesElv > BegPnt.Z AndAlso DesElv < EndPnt.Z Then DstVal = LinDis * ((DesElv - BegPnt.Z) / (EndPnt.Z - BegPnt.Z))
        ElseIf BegPnt.Z > EndPnt.Z Then
            ' Falling line, Z 110 to 100 over 50, DesElv 104: 50 - 50 * 0.4 = 30 from BegPnt.
            If DesElv > EndPnt.Z AndAlso DesElv < BegPnt.Z Then DstVal = LinDis - (LinDis * ((DesElv - EndPnt.Z) / (BegPnt.Z - EndPnt.Z)))
        End If
        Return DstVal
    End Function

    ''' <summary>
    ''' Assigns a new Z value to the given Point3d.
    ''' </summary>
    ''' <param name="OrgPnt">The input Point3d.</param>
    ''' <param name="NewElv">The <see cref="[Double]"/> value which is the new <b>Z value</b>.</param>
    ''' <returns><see cref="Point3d"/> : The new point.</returns>
    ''' <remarks>The <paramref name="NewElv"/> is an absolute elevation, not a relative one.</remarks>
    Public Function Flattened(ByVal OrgPnt As Point3d,
                              Optional ByVal NewElv As Double = 0) As Point3d
        Return New Point3d(OrgPnt.X, OrgPnt.Y, NewElv)
    End Function

    ''' <summary>
    ''' Find if two <see cref="Point3d"/> objects are <b>effectively</b> the same.
    ''' Values will be compared with a fuzz factor of .00000001
    ''' </summary>
    ''' <param name="PriPnt">The first Point3d.</param>
    ''' <param name="SecPnt">The second Point3d.</param>
    ''' <returns>Whether they are effectively equal.</returns>
    Public Function FuzzEquals(ByVal PriPnt As Point3d,
                               ByVal SecPnt As Point3d) As Boolean
        Return SupGenMath.PntEqual(PriPnt, SecPnt, True, 1.0E-8)
    End Function

    ''' <summary>
    ''' Find the middle between two 3D points.
    ''' </summary>
    ''' <param name="PriPnt">The first point of the two.</param>
    ''' <param name="SecPnt">The second point of the two.</param>
    ''' <returns><see cref="Point3d"/></returns>
    Public Function HalfWayTo(ByVal PriPnt As Point3d,
                              ByVal SecPnt As Point3d) As Point3d
        ' The distance given to PntOnLine is horizontal.
        Return SupGenMath.PntOnLine(PriPnt, SecPnt, DistanceTo(PriPnt, SecPnt, False) * 0.5)
    End Function

    ''' <summary>
    ''' Check if the given point is inside the viewable range of AutoCAD.
    ''' For drawing check <see cref="SupExtExtents3d.IsValid(Extents3d)"/>
    ''' </summary>
    ''' <param name="WrkPnt">The <see cref="Point3d"/> to check.</param>
    ''' <returns>Whether the <see cref="Point3d"/> is valid.</returns>
    Public Function IsValid(ByVal WrkPnt As Point3d) As Boolean
        Dim ValChk As Boolean = False

        ' Each coordinate must be under 1e20 in magnitude.
        Dim IsBig As Boolean = Math.Abs(WrkPnt.X) < 10 ^ 20
        IsBig = IsBig AndAlso Math.Abs(WrkPnt.Y) < 10 ^ 20
        IsBig = IsBig AndAlso Math.Abs(WrkPnt.Z) < 10 ^ 20
        ' The coordinates must also not sum to exactly zero, so (0,0,0) and (5,-5,0) both return
        ' False.
        If IsBig AndAlso WrkPnt.X + WrkPnt.Y + WrkPnt.Z <> 0 Then ValChk = True

        Return ValChk
    End Function

    ''' <summary>
    ''' Normalize a <see cref="[Point3d]"/> so that it goes from 1 to 0 (<paramref name="ChkPnt"/> / (X²+Y²+Z²)^.5).
    ''' </summary>
    ''' <param name="ChkPnt">The input point.</param>
    <Runtime.CompilerServices.Extension> Public Sub Normalize(ByRef ChkPnt As Point3d)
        ' (3,4,0) has length 5 and becomes (0.6,0.8,0). A zero point divides 0 by 0 and gives NaN
        ' coordinates without throwing.
        Dim Hypotenuse As Double = ((ChkPnt.X ^ 2 + ChkPnt.Y ^ 2 + ChkPnt.Z ^ 2) ^ 0.5)
        Dim X, Y, Z As Double
        X = ChkPnt.X / Hypotenuse
        Y = ChkPnt.Y / Hypotenuse
        Z = ChkPnt.Z / Hypotenuse
        ChkPnt = New Point3d(X, Y, Z)
    End Sub

    ''' <summary>
    ''' Nudges the given <see cref="Point3d"/> in one of two directions randomly
    ''' </summary>
    ''' <param name="OrgPnt">The input point.</param>
    ''' <param name="UseFac">A small fudge factor between relative errors.</param>
    ''' <returns>The nudged point.</returns>
    Public Function Nudged(ByVal OrgPnt As Point3d,
                           Optional ByVal UseFac As Double = 0.0001) As Point3d

        '-------------------------------------------------------------------------------------Get the nudge value
        Dim ChkVal As Double = (New Random).NextDouble * UseFac * 10
        '-------------------------------------------------------------------------Increase or decrease randomly
        If DateTime.Now.Second > 30 Then
            ' The nudge is under UseFac * 10, so under 0.001 by default. At seconds 31 to 59 the
            ' point moves +X -Y, otherwise -X +Y.
            Return New Point3d(SupGenDouble.Add(OrgPnt.X, ChkVal), SupGenDouble.Subtract(OrgPnt.Y, ChkVal), OrgPnt.Z)
        Else
            Return New Point3d(SupGenDouble.Subtract(OrgPnt.X, ChkVal), SupGenDouble.Add(OrgPnt.Y, ChkVal), OrgPnt.Z)
        End If
    End Function

    ''' <summary>
    ''' Get a new <see cref="Point3d"/> from an existing <see cref="Point3d"/> by a given distance total
    ''' percentage.
    ''' </summary>
    ''' <param name="PriPnt">The <b>start</b> of the line.</param>
    ''' <param name="SecPnt">The <b>end</b> of the line.</param>
    ''' <param name="DisPer">The percentage as a decimal of the whole line to travel.(one where the .50 is 50%)</param>
    ''' <returns><see cref="Point3d"/> : The new point on the line at the desired percent of the total distance.</returns>
    Public Function PartWayTo(ByVal PriPnt As Point3d,
                              ByVal SecPnt As Point3d,
                              ByVal DisPer As Double) As Point3d
        ' A line of 200 with DisPer 0.25 gives the point 50 from PriPnt.
        Return SupGenMath.PntOnLine(PriPnt, SecPnt, SupGenMath.Distance(PriPnt, SecPnt, False) * DisPer)
    End Function

    ''' <summary>
    ''' Gets a new <see cref="Point3d"/> to the left of a given <see cref="Point3d"/>.
    ''' </summary>
    ''' <param name="PriPnt">The <b>start</b> of the line.</param>
    ''' <param name="SecPnt">The <b>end</b> of the line.</param>
    ''' <param name="UseDis">The initial distance from the start of the line.</param>
    ''' <param name="OfsDis">The distance from the line to put the point on the left.</param>
    ''' <returns><see cref="Point3d"/> : The resultant point new on the left.</returns>
    ''' <remarks>This is more of a direct dimension way of getting the point.</remarks>
    Public Function PointLeft(ByVal PriPnt As Point3d,
                              ByVal SecPnt As Point3d,
                              ByVal UseDis As Double,
                              ByVal OfsDis As Double) As Point3d

        '----------------------------------------------------The X and Y of the point on the line the distance away
        Dim NewPnt As Point3d = SupGenMath.PntPolar(PriPnt, SupGenMath.Azimuth(PriPnt, SecPnt), UseDis, Double.MinValue)
        '-------------------------------------------------------------Get the X and Y distance away from that point
        NewPnt = SupGenMath.PntPolar(NewPnt, SupGenMath.Azimuth(PriPnt, SecPnt) + 270, OfsDis, Double.MinValue)
        ' Z is interpolated along the line by UseDis and does not change with the offset. Z 100 to
        ' 110 over 50 with UseDis 20 gives 104. PriPnt and SecPnt must differ in X or Y.
        SetElevAbsolute(NewPnt, PriPnt.Z + ((SecPnt.Z - PriPnt.Z) * (UseDis / DistanceTo(PriPnt, SecPnt, False))))
        Return NewPnt
    End Function

    ''' <summary>
    ''' Gets a new <see cref="Point3d"/> to the right of a given <see cref="Point3d"/>.
    ''' </summary>
    ''' <param name="PriPnt">The <b>start</b> of the line.</param>
    ''' <param name="SecPnt">The <b>end</b> of the line.</param>
    ''' <param name="UseDis">The initial distance from the start of the line.</param>
    ''' <param name="OfsDis">The distance from the line to put the point on the Right.</param>
    ''' <returns><see cref="Point3d"/> : The resultant point new on the Right.</returns>
    ''' <remarks>This is more of a direct dimension way of getting the point.</remarks>
    Public Function PointRight(ByVal PriPnt As Point3d,
                               ByVal SecPnt As Point3d,
                               ByVal UseDis As Double,
                               ByVal OfsDis As Double) As Point3d
        Dim NewPnt As Point3d = SupGenMath.PntPolar(PriPnt, SupGenMath.Azimuth(PriPnt, SecPnt), UseDis, Double.MinValue)
        ' Adding 90 to the azimuth turns the other way from the +270 used in PointLeft.
        NewPnt = SupGenMath.PntPolar(NewPnt, SupGenMath.Azimuth(PriPnt, SecPnt) + 90, OfsDis, Double.MinValue)
        SetElevAbsolute(NewPnt, PriPnt.Z + ((SecPnt.Z - PriPnt.Z) * (UseDis / DistanceTo(PriPnt, SecPnt, False))))
        Return NewPnt
    End Function

    ''' <summary>
    ''' Get a new <see cref="Point3d"/> at an angle from an existing <see cref="Point3d"/>
    ''' by a given distance.
    ''' </summary>
    ''' <param name="PriPnt">The <b>Start</b> of the line.</param>
    ''' <param name="SecPnt">The <b>End</b> of the line.</param>
    ''' <param name="UseDis">The value which determines the distance to move the point.</param>
    ''' <returns><see cref="Point3d"/> : The new point.</returns>
    ''' <remarks>The new point will be in the direction from the start to the end point</remarks>
    Public Function PointTo(ByVal PriPnt As Point3d,
                            ByVal SecPnt As Point3d,
                            ByVal UseDis As Double) As Point3d
        Return PointPolar(PriPnt, SupGenMath.Azimuth(PriPnt, SecPnt), UseDis)
    End Function

    ''' <summary>
    ''' Get a new <see cref="Point3d"/> at an angle from an existing <see cref="Point3d"/>
    ''' by a given distance.
    ''' </summary>
    ''' <param name="BegPnt">The input point.</param>
    ''' <param name="UseAzi">The value which determines the angle to orient the move by.</param>
    ''' <param name="UseDis">The value which determines the distance to move the point.</param>
    ''' <returns><see cref="Point3d"/> : The new point.</returns>
    Public Function PointPolar(ByVal BegPnt As Point3d,
                               ByVal UseAzi As Double,
                               ByVal UseDis As Double) As Point3d

        ' The azimuth is in degrees, clockwise from north: Y uses cosine and X uses sine. From
        ' (0,0), azimuth 90 and distance 10 give (10,0). Z is kept.
        Dim AziY As Double = BegPnt.Y + UseDis * Math.Cos(UseAzi * Math.PI / 180)
        Dim AziX As Double = BegPnt.X + UseDis * Math.Sin(UseAzi * Math.PI / 180)
        Dim AziZ As Double = BegPnt.Z

        PointPolar = New Point3d(AziX, AziY, AziZ)

    End Function

    ''' <summary>
    ''' Round all three parts of the given <see cref="Point3d"/> to the desired
    ''' number of digits.
    ''' </summary>
    ''' <param name="OrgPnt">The original <see cref="Point3d"/>.</param>
    ''' <param name="NumDec">The number of places to round each of the parts to.</param>
    ''' <returns><see cref="Point3d"/> : The new rounded <see cref="Point3d"/>.</returns>
    Public Function Rounded(ByVal OrgPnt As Point3d,
                            Optional ByVal NumDec As Integer = 2) As Point3d

        ' By default Math.Round sends an exact half to the even digit, so 0.125 becomes 0.12. A
        ' NumDec below 0 or above 15 throws.
        Dim NewX As Double = Math.Round(OrgPnt.X, NumDec)
        Dim NewY As Double = Math.Round(OrgPnt.Y, NumDec)
        Dim NewZ As Double = Math.Round(OrgPnt.Z, NumDec)
        Return New Point3d(NewX, NewY, NewZ)

    End Function

    ''' <summary>
    ''' Gets a point from the original point at the scale given from the base point given.
    ''' (<paramref name="PrcPnt"/> - <paramref name="BasPnt"/>) * <paramref name="SclFac"/> + <paramref name="BasPnt"/>.
    ''' </summary>
    ''' <param name="PrcPnt">Point to get new coordinates for.</param>
    ''' <param name="BasPnt">Point to scale from.</param>
    Public Function ScaleBy(ByVal PrcPnt As Point3d,
                               ByVal BasPnt As Point3d,
                               ByVal SclFac As Scale3d) As Point3d

        ' Base (10,10,0), point (12,14,0) and scale 2 give (14,18,0).
        Dim OutX As Double = (PrcPnt.X - BasPnt.X) * SclFac.X
        Dim OutY As Double = (PrcPnt.Y - BasPnt.Y) * SclFac.Y
        Dim OutZ As Double = (PrcPnt.Z - BasPnt.Z) * SclFac.Z
        Return New Point3d(BasPnt.X + OutX, BasPnt.Y + OutY, BasPnt.Z + OutZ)

    End Function

    ''' <summary>
    ''' Updates the given <see cref="Point3d"/> with values from a comma delimited
    ''' string.
    ''' </summary>
    ''' <param name="CnvPnt">The original <see cref="Point3d"/>.</param>
    ''' <param name="StrVal">The string value to convert from.</param>
    <Runtime.CompilerServices.Extension> Public Sub SetByString(ByRef CnvPnt As Point3d, ByVal StrVal As String)

        ' Only two or three fields are used, two giving Z 0. Any other count leaves the point as
        ' it was. CDbl follows the current culture and throws on text that is not a number.
        Dim ArrPts As New List(Of String)(StrVal.Split(","c))

        If ArrPts.Count = 2 Then
            CnvPnt = New Point3d(CDbl(ArrPts(0)), CDbl(ArrPts(1)), 0)
        ElseIf ArrPts.Count = 3 Then
            CnvPnt = New Point3d(CDbl(ArrPts(0)), CDbl(ArrPts(1)), CDbl(ArrPts(2)))
        End If

    End Sub

    ''' <summary>
    ''' Updates a given <see cref="Point3d"/> to the elevation specified.
    ''' </summary>
    ''' <param name="WrkPnt">The working point to change the Z of.</param>
    ''' <param name="NewElv">The new eleation value.</param>
    ''' <remarks>This is the recommended way instead of adjusting individual values off a point.</remarks>
    Public Sub SetElevAbsolute(ByRef WrkPnt As Point3d,
                                      ByVal NewElv As Double)
        WrkPnt = New Point3d(WrkPnt.X, WrkPnt.Y, NewElv)
    End Sub

    ''' <summary>
    ''' Set a <see cref="Point3d"/>'s <see cref="Point3d.Z"/> according to the grade from a given <see cref="Line"/>.
    ''' </summary>
    ''' <param name="WrkPnt">The input <see cref="Point3d"/>.</param>
    ''' <param name="PriPnt">The first <see cref="Geometry.Point3d"/> that makes the line.</param>
    ''' <param name="SecPnt">The second <see cref="Geometry.Point3d"/> that makes the line.</param>
    Public Sub SetElevOnGrade(ByRef WrkPnt As Point3d, ByVal PriPnt As Point3d, ByVal SecPnt As Point3d)

        Dim NewElv As Double
        Dim EleDif As Double = SecPnt.Z - PriPnt.Z
        Dim FulDis As Double = DistanceTo(PriPnt, SecPnt, False)
        Dim PntDis As Double = DistanceTo(PriPnt, WrkPnt, False)
        ' The distance from PriPnt is never negative, so a point behind PriPnt gets the same Z as
        ' one the same distance ahead. Z 100 to 104 over 40, with a point 10 away, gives 101.
        NewElv = PriPnt.Z + (EleDif * (PntDis / FulDis))

        WrkPnt = New Point3d(WrkPnt.X, WrkPnt.Y, NewElv)
    End Sub

    ''' <summary>
    ''' Set the elevation to a given <see cref="Point3d"/> by a grade
    ''' </summary>
    ''' <param name="WrkPnt">The ORoginal <see cref="Point3d"/></param>
    ''' <param name="RefPnt">The point used to extend the ELevation.</param>
    ''' <param name="GrdVal">The value to increase the elevation (grade).</param>
    ''' <param name="GrdMth">The manor in which to increase the elevation (grade).</param>
    ''' <remarks><paramref name="GrdMth"/> can be a %, a degree, a ratio, or a delta Z.</remarks>
    Public Sub SetElevByGrade(ByRef WrkPnt As Point3d, ByVal RefPnt As Point3d, ByVal GrdVal As Double, ByVal GrdMth As GradeMethod)

        ' Worked numbers at a horizontal distance of 50 from RefPnt: Degree 45 adds 50, Percent 2
        ' adds 1, Ratio 4 adds 12.5, Vertical 3 adds 3 whatever the distance.
        Dim FulDis As Double = DistanceTo(RefPnt, WrkPnt, False)
        Dim AddElv As Double = RefPnt.Z
        Select Case GrdMth
            Case GradeMethod.Degree
                AddElv += (FulDis * System.Math.Tan(SupGenDouble.ToRadians(GrdVal)))
            Case GradeMethod.Percent
                AddElv += (FulDis * (GrdVal / 100))
            Case GradeMethod.Ratio
                ' A Ratio of 0 divides by zero, and the elevation becomes infinity.
                AddElv += (FulDis / GrdVal)
            Case GradeMethod.Vertical
                AddElv += GrdVal
        End Select
        ' A GradeMethod not matched above, such as 0, leaves Z at RefPnt.Z.
        WrkPnt = New Point3d(WrkPnt.X, WrkPnt.Y, AddElv)

    End Sub

    ''' <summary>
    ''' Updates a given <see cref="Point3d"/> to be offset by the specified
    ''' value from the original elevation.
    ''' </summary>
    ''' <param name="WrkPnt">The working point to change the Z of.</param>
    ''' <param name="ElvDif">The new eleation value.</param>
    ''' <remarks><see cref="Point3d.Y"/> and <see cref="Point3d.X"/> are unaffected by this function.</remarks>
    Public Sub SetElevRelative(ByRef WrkPnt As Point3d,
                                      ByVal ElvDif As Double)
        WrkPnt = New Point3d(WrkPnt.X, WrkPnt.Y, (WrkPnt.Z + ElvDif))
    End Sub

    ''' <summary>
    ''' Subtract the X and Y of a given <see cref="Point3d"/> from the original.
    ''' </summary>
    ''' <param name="WrkPnt">The working X, Y and Z.</param>
    ''' <param name="SubPnt">The things to take away from each.</param>
    ''' <returns><see cref="Point3d"/> : The delta point.</returns>
    Public Function Subtract(ByRef WrkPnt As Point3d,
                                    ByVal SubPnt As Point3d) As Point3d

        ' WrkPnt is ByRef, so the caller's point is changed as well as returned.
        WrkPnt = New Point3d((WrkPnt.X - SubPnt.X), (WrkPnt.Y - SubPnt.Y), (WrkPnt.Z - SubPnt.Z))
        Return WrkPnt

    End Function
    ''' <summary>
    ''' Gets a new <see cref="Geometry.Point3d"/>, West(Left) of a given <see cref="Geometry.Point3d"/> by the given Offset distance.
    ''' </summary>
    ''' <param name="PriPnt">The original point to get the new one west(left) of.</param>
    ''' <param name="OfsDis">The distance to move the <see cref="Geometry.Point3d"/> by.</param>
    ''' <returns>The new westerly <see cref="Geometry.Point3d"/>.</returns>
    Public Function West(ByVal PriPnt As Point3d,
                                ByVal OfsDis As Double) As Point3d

        West = New Point3d(PriPnt.X - OfsDis, PriPnt.Y, PriPnt.Z)

    End Function

    ''' <summary>
    ''' Gets a new <see cref="Geometry.Point3d"/>, East(Right) of a given <see cref="Geometry.Point3d"/> by the given Offset distance.
    ''' </summary>
    ''' <param name="PriPnt">The original point to get the new one east(right) of.</param>
    ''' <param name="OfsDis">The distance to move the <see cref="Geometry.Point3d"/> by.</param>
    ''' <returns>The new easterly <see cref="Geometry.Point3d"/>.</returns>
    Public Function East(ByVal PriPnt As Point3d,
                                ByVal OfsDis As Double) As Point3d

        East = New Point3d(PriPnt.X + OfsDis, PriPnt.Y, PriPnt.Z)

    End Function

    ''' <summary>
    ''' Gets a new <see cref="Geometry.Point3d"/>, North(Up) of a given <see cref="Geometry.Point3d"/> by the given Offset distance.
    ''' </summary>
    ''' <param name="PriPnt">The original point to get the new one North(Up) of.</param>
    ''' <param name="OfsDis">The distance to move the <see cref="Geometry.Point3d"/> by.</param>
    ''' <returns>The new northerly <see cref="Geometry.Point3d"/>.</returns>
    Public Function North(ByVal PriPnt As Point3d,
                                 ByVal OfsDis As Double) As Point3d

        North = New Point3d(PriPnt.X, PriPnt.Y + OfsDis, PriPnt.Z)

    End Function

    ''' <summary>
    ''' Gets a new <see cref="Geometry.Point3d"/>, South(Down) of a given <see cref="Geometry.Point3d"/> by the given Offset distance.
    ''' </summary>
    ''' <param name="PriPnt">The original point to get the new one South(Down) of.</param>
    ''' <param name="OfsDis">The distance to move the <see cref="Geometry.Point3d"/> by.</param>
    ''' <returns>The new southerly <see cref="Geometry.Point3d"/>.</returns>
    Public Function South(ByVal PriPnt As Point3d,
                                 ByVal OfsDis As Double) As Point3d

        South = New Point3d(PriPnt.X, PriPnt.Y - OfsDis, PriPnt.Z)

    End Function

    ''' <summary>
    ''' Gets a new <see cref="Geometry.Point3d"/>, Up(North) of a given <see cref="Geometry.Point3d"/> by the given Offset distance.
    ''' </summary>
    ''' <param name="PriPnt">The original point to get the new one North(Up) of.</param>
    ''' <param name="OfsDis">The distance to move the <see cref="Geometry.Point3d"/> by.</param>
    ''' <returns>The new upper <see cref="Geometry.Point3d"/>.</returns>
    Public Function Up(ByVal PriPnt As Point3d,
                              ByVal OfsDis As Double) As Point3d

        Up = New Point3d(PriPnt.X, PriPnt.Y, PriPnt.Z + OfsDis)

    End Function

    ''' <summary>
    ''' Gets a new <see cref="Geometry.Point3d"/>, Down(South) of a given <see cref="Geometry.Point3d"/> by the given Offset distance.
    ''' </summary>
    ''' <param name="PriPnt">The original point to get the new one Down(South) of.</param>
    ''' <param name="OfsDis">The distance to move the <see cref="Geometry.Point3d"/> by.</param>
    ''' <returns>The new downer <see cref="Geometry.Point3d"/>.</returns>
    Public Function Down(ByVal PriPnt As Point3d,
                                ByVal OfsDis As Double) As Point3d

        Down = New Point3d(PriPnt.X, PriPnt.Y, PriPnt.Z - OfsDis)

    End Function

    ''' <summary>
    ''' Get the slope of a line between two points.
    ''' </summary>
    ''' <param name="PriPnt">The <b>start point</b> of the line.</param>
    ''' <param name="SecPnt">The <b>end point</b> of the line.</param>
    ''' <returns><see cref="Double"/> => The slope.</returns>
    Public Function SlopeTo(ByVal PriPnt As Point3d,
                            ByVal SecPnt As Point3d) As Double

        Dim OutSlp As Double = 0
        ' Rise 2 over 50 gives 0.04. A zero horizontal distance gives 0, the same as a level line.
        Dim Rizing As Double = SecPnt.Z - PriPnt.Z
        Dim TotDis As Double = DistanceTo(PriPnt, SecPnt, False)
        '─────────────────────────────────────────────────────────────────────────Can't get slope if it's vertical
        If TotDis > 0 And Rizing <> 0 Then OutSlp = Rizing / TotDis
        SlopeTo = OutSlp

    End Function

    ''' <summary>
    ''' Convert the given Point3d into a Point2d using just its x and y
    ''' </summary>
    ''' <param name="CnvPnt">The Point3d to convert.</param>
    ''' <returns>This point in 2D.</returns>
    Public Function To2D(ByVal CnvPnt As Point3d) As Point2d
        Return New Point2d(CnvPnt.X, CnvPnt.Y)
    End Function

    ''' <summary>
    ''' Displays a Point3d in a comma delimited string
    ''' </summary>
    ''' <param name="CnvPnt">The Point3d to convert.</param>
    ''' <param name="FmtStr">The string value used to format the double value(for example "n3", can be empty "").</param>
    ''' <returns>"{X},{Y}"</returns>
    <Runtime.CompilerServices.Extension> Public Function ToStringXY(ByVal CnvPnt As Point3d,
                                                    Optional ByVal FmtStr As String = "") As String
        ' An empty FmtStr formats the same as plain ToString, in the current culture.
        Return CnvPnt.X.ToString(FmtStr) & "," & CnvPnt.Y.ToString(FmtStr)
    End Function

    ''' <summary>
    ''' Displays a Point3d in a comma delimited string
    ''' </summary>
    ''' <param name="CnvPnt">The Point3d to convert.</param>
    ''' <param name="FmtStr">The string value used to format the double value(for example "n3", can be empty "").</param>
    ''' <returns>"{X},{Y},{Z}"</returns>
    <Runtime.CompilerServices.Extension> Public Function ToStringXYZ(ByVal CnvPnt As Point3d,
                                                                 Optional ByVal FmtStr As String = "") As String
        Return CnvPnt.X.ToString(FmtStr) & "," & CnvPnt.Y.ToString(FmtStr) & "," & CnvPnt.Z.ToString(FmtStr)
    End Function

    ''' <summary>
    ''' Displays a Point3d in a comma delimited string
    ''' </summary>
    ''' <param name="CnvPnt">The Point3d to convert.</param>
    ''' <returns>"{Y},{X}"</returns>
    <Runtime.CompilerServices.Extension> Public Function ToStringYX(ByVal CnvPnt As Point3d) As String
        ' Y comes first here, then X.
        Return CnvPnt.Y.ToString & "," & CnvPnt.X.ToString
    End Function

    ''' <summary>
    ''' Find which side a given <see cref="Point3d" /> is relative to a <see cref="Line" />
    ''' Or if it's inline(0), left(1), or right(-1)
    ''' </summary>
    ''' <param name="ChkPnt">The Point3d.</param>
    ''' <param name="BegPnt">The First Point3d which makes the Line.</param>
    ''' <param name="EndPnt">The Second Point3d which makes the Line.</param>
    ''' <returns>Integer</returns>
    Public Function WhichSide(ByVal ChkPnt As Point3d,
                                     ByVal BegPnt As Point3d,
                                     ByVal EndPnt As Point3d) As Integer

        Dim WhchSid As Integer = 0
        ' Cross product of (End - Beg) and (Chk - Beg). Worked values: Beg (0,0), End (10,0), Chk
        ' (5,5) gives 50 and returns -1, while Chk (5,-5) gives -50 and returns 1.
        Dim Determinant As Double = ((ChkPnt.Y - BegPnt.Y) * (EndPnt.X - BegPnt.X)) _
                                    - ((EndPnt.Y - BegPnt.Y) * (ChkPnt.X - BegPnt.X))
        ' Only an exact zero counts as collinear. A point a hair off the line gets a side, not 0.
        If Determinant > 0 Then
            WhchSid = -1
        ElseIf Determinant = 0 Then
            '-------------------------------------------Then they are in the same azimuth direction or the opposite
            If SupGenDouble.FuzzEqual(SupGenMath.Azimuth(BegPnt, EndPnt), SupGenMath.Azimuth(BegPnt, ChkPnt), 0.001) Then
                ' Collinear points give 0 when they lie on the segment from BegPnt to EndPnt. They
                ' give 2 when they lie on the same line past one of the ends, so callers can see
                ' four results: -1, 0, 1 and 2.
                If DistanceTo(BegPnt, ChkPnt, False) <= DistanceTo(BegPnt, EndPnt, False) Then
                    WhchSid = 0
                Else
                    WhchSid = 2
                End If
            Else
                ' Here ChkPnt lies along the line on the far side of BegPnt from EndPnt, so it is
                ' measured from EndPnt instead.
                If DistanceTo(EndPnt, ChkPnt, False) <= DistanceTo(EndPnt, BegPnt, False) Then
                    WhchSid = 0
                Else
                    WhchSid = 2
                End If
            End If
        Else
            WhchSid = 1
        End If
        Return WhchSid

    End Function

    ''' <summary>
    ''' Create a List of Point3d.
    ''' </summary>
    ''' <param name="PntArr">The array of Point3d.</param>
    Public Function ToList(ByVal PntArr As Point3d()) As List(Of Point3d)
        Dim PntLst As New List(Of Point3d)
        For Each PrcPnt As Point3d In PntArr
            PntLst.Add(PrcPnt)
        Next
        Return PntLst
    End Function

    ''' <summary>
    ''' Determine the area of a list of points, regardless of the amount of sides.
    ''' </summary>
    ''' <param name="ChkLst">A list of Point3d's to derive the area from.</param>
    ''' <returns>The signed area of the outline.</returns>
    Public Function Area(ByVal ChkLst As List(Of Point3d)) As Double
        Dim AreVal As Double = 0
        ' Fewer than three points return 0. Z is ignored.
        If ChkLst.Count >= 3 Then

            Dim WrkLst As New List(Of Point3d)(ChkLst.ToArray)
            ' Removing a closing repeat keeps the loop from adding a zero-length edge; the wrap to
            ' 0 below adds the closing edge instead.
            If SupGenMath.PntEqual(WrkLst(WrkLst.Count - 1), WrkLst(0), False, 1.0E-8) Then
                WrkLst.RemoveAt(WrkLst.Count - 1)
            End If
            For P As Integer = 0 To WrkLst.Count - 1
                ' The sign follows the order of the points. (0,0),(1,0),(1,1),(0,1), going
                ' counter-clockwise, gives -1; the reverse order gives 1.
                Dim N As Integer = CInt(IIf((P < (WrkLst.Count - 1)), (P + 1), 0))
                AreVal += (((WrkLst(N).X - WrkLst(P).X) * (WrkLst(N).Y + WrkLst(P).Y)) / 2.0)
            Next
        End If
        Return AreVal
    End Function

    ''' <summary>
    ''' Find the average value of the entire List.
    ''' </summary>
    ''' <param name="PntLst">Selection of objects to search for the average.</param>
    ''' <returns>The average point of the sum of all X(s), Y(s). and Z(s).</returns>
    Public Function Average(ByVal PntLst As List(Of Point3d)) As Point3d
        Dim AvgX As Double
        Dim AvgY As Double
        Dim AvgZ As Double
        For Each BasPnt As Point3d In PntLst
            AvgX += BasPnt.X
            AvgY += BasPnt.Y
            AvgZ += BasPnt.Z
        Next
        ' An empty list divides by a zero count.
        AvgX /= SupExtInteger.ToDouble(PntLst.Count)
        AvgY /= SupExtInteger.ToDouble(PntLst.Count)
        AvgZ /= SupExtInteger.ToDouble(PntLst.Count)
        Return New Point3d(AvgX, AvgY, AvgZ)
    End Function

    ''' <summary>
    ''' Get the Bisectors(directions for where the angle is lost in a <see cref="Length"/>) of a list of points.
    ''' </summary>
    ''' <param name="PntLst">The list of points to make the bisectors for.</param>
    ''' <param name="VecLen">The <see cref="Length"/> of the vectors.</param>
    ''' <param name="ClkWis">If the angle should go in a clockwise manner.</param>
    ''' <returns>A collection of <see cref="Segment"/>(s) bisecting the angles between the points.</returns>
    <Runtime.CompilerServices.Extension> Public Function Bisectors(ByVal PntLst As List(Of Point3d),
                                                       ByVal VecLen As Double,
                                                       Optional ByVal ClkWis As Boolean = True) As List(Of Segment)
        Bisectors = New List(Of Segment)
        For P As Integer = 0 To PntLst.Count - 1
            Dim PreAzi As Double = 0
            Dim NexAzi As Double = 0
            '---------------------------------------------------------------------If there is a point after this one
            If P < PntLst.Count - 1 Then
                NexAzi = SupGenMath.Azimuth(PntLst.Item(P), PntLst.Item(P + 1))
                If P = 0 Then
                    PreAzi = NexAzi + 180
                Else
                    PreAzi = SupGenMath.Azimuth(PntLst.Item(P), PntLst.Item(P - 1))
                End If
            Else
                ' The last point (or a single point) needs a point before it; a one-point list
                ' throws here. The missing direction at each end is the reverse of the one that
                ' exists, as if the path ran straight on.
                PreAzi = SupGenMath.Azimuth(PntLst.Item(P), PntLst.Item(P - 1))
                NexAzi = PreAzi + 180
            End If
            ' Unit-length points in each direction give AzimuthMiddle three points to bisect the
            ' corner.
            Dim POne As Point3d = SupGenMath.PntPolar(PntLst.Item(P), PreAzi, 1, Double.MinValue)
            Dim PTwo As Point3d = SupGenMath.PntPolar(PntLst.Item(P), NexAzi, 1, Double.MinValue)
            Dim MidAzi As Double = SupGenMath.AzimuthMiddle(PntLst.Item(P), POne, PTwo, ClkWis)
            Dim NewSeg As New Segment
            NewSeg.BegPnt = PntLst.Item(P)
            NewSeg.EndPnt = SupGenMath.PntPolar(NewSeg.BegPnt, MidAzi, VecLen, Double.MinValue)
            Bisectors.Add(NewSeg)
        Next
    End Function

    ''' <summary>
    ''' Find the center of the <see cref="Point3d"/>(s)
    ''' or the average of the outermost <see cref="Point3d"/>(s)
    ''' </summary>
    ''' <param name="ChkLst">List to check the centroid of. Can be open or closed.</param>
    ''' <param name="CalMth">Which <see cref="CentroidMethod"/> to determine which way the Centroid is computed.</param>
    ''' <returns>A centroid <see cref="Point3d"/></returns>
    <Runtime.CompilerServices.Extension> Public Function Centroid(ByVal ChkLst As List(Of Point3d),
                                                   Optional ByVal CalMth As CentroidMethod = CentroidMethod.Standard) As Point3d
        Centroid = New Point3d
        Dim WrkLst As New List(Of Point3d)(ChkLst.ToArray)
        ' One point is returned as is and two points give their midpoint, whatever CalMth is. The
        ' methods below need three or more points.
        If WrkLst.Count = 1 Then
            Centroid = WrkLst(0)
        ElseIf WrkLst.Count = 2 Then
            Centroid = HalfWayTo(WrkLst(0), WrkLst(1))
        Else
            '-------------------------------------------------------------Do the outer points that make up the Extents
            Dim PltExt As Extents3d = Extents(ChkLst)
            '-----------------------------------------------------------------------------Make sure it's an outline
            If SupGenMath.PntEqual(WrkLst(WrkLst.Count - 1), WrkLst(0), False, 0.00000001) Then
                ' A closing repeat of the first point is dropped so Average and Median do not
                ' weight the first point twice.
                WrkLst.RemoveAt(WrkLst.Count - 1)
            End If
            Select Case CalMth
                Case CentroidMethod.Average
                    Dim SumY As Double
                    Dim SumX As Double
                    Dim SumZ As Double
                    For Each SumPnt As Point3d In WrkLst
                        SumY += SumPnt.Y
                        SumX += SumPnt.X
                        SumZ += SumPnt.Z
                    Next
                    SumY = SumY / SupExtInteger.ToDouble(WrkLst.Count)
                    SumX = SumX / SupExtInteger.ToDouble(WrkLst.Count)
                    SumZ = SumZ / SupExtInteger.ToDouble(WrkLst.Count)
                    Centroid = New Point3d(SumX, SumY, SumZ)

                Case CentroidMethod.Median
                    '--------------------------------Initialize a collection of groups of values of all the objects
                    Dim SumY As New List(Of Double)
                    Dim SumX As New List(Of Double)
                    Dim SumZ As New List(Of Double)
                    '---------------------------------------------------------------Add to the collection of values
                    For Each SumPnt As Point3d In WrkLst
                        SumY.Add(SumPnt.Y)
                        SumX.Add(SumPnt.X)
                        SumZ.Add(SumPnt.Z)
                    Next
                    '---------------------------------------------------------------Find the median of the groups
                    Centroid = New Point3d(SupGenDouble.Median(SumX), SupGenDouble.Median(SumY), SupGenDouble.Median(SumZ))

                Case CentroidMethod.Standard
                    ' Each point is shifted so the extents' MinPoint becomes the origin. The cross
                    ' products then work on smaller numbers. Area does not change under a shift,
                    ' so calling Area on the unshifted list below still gives the matching
                    ' divisor.
                    Dim RelInd As New List(Of Point3d)
                    For Each WrkPnt As Point3d In WrkLst
                        RelInd.Add(New Point3d(WrkPnt.X - PltExt.MinPoint.X, WrkPnt.Y - PltExt.MinPoint.Y, WrkPnt.Z - PltExt.MinPoint.Z))
                    Next
                    ' A zero Area, as with collinear or repeated points, makes the divisions below
                    ' give NaN or infinity instead of throwing, so the outline must enclose some
                    ' area.
                    Dim Areaof As Double = Area(ChkLst)
                    '---------------------------------------------------------------Setup The Single Method Variables
                    Dim CenY As Double = 0
                    Dim CenX As Double = 0
                    Dim CenZ As Double = 0
                    Dim DetVal As Double = 0
                    '---------------------------------------Create a replicate of the points using the lowest point
                    '---------------------------------As 0, 0,, 0 so each weight is relative to the drawing center
                    WrkLst = New List(Of Point3d)(RelInd.ToArray)
                    '-------------------------------------------------------------------Work with the resultant values
                    For I = 0 To WrkLst.Count - 1
                        ' N wraps to 0 on the last index so the edge from the last point back to
                        ' the first is counted. The closing repeat was removed above, so the wrap
                        ' does not add a zero-length edge.
                        Dim N As UInteger = CUInt(IIf((I < (WrkLst.Count - 1)), (I + 1), 0))
                        DetVal = (((WrkLst(I).X * WrkLst(N).Y) - (WrkLst(N).X * WrkLst(I).Y)))
                        CenX += (WrkLst(I).X + WrkLst(N).X) * DetVal
                        CenY += (WrkLst(I).Y + WrkLst(N).Y) * DetVal
                        CenZ += (WrkLst(I).Z + WrkLst(N).Z) * DetVal
                    Next
                    '-----------------------------------Then the X and Y need to be multiplied by 1/6 the total area
                    CenY /= (6 * Areaof)
                    CenX /= (6 * Areaof)
                    CenZ /= (6 * Areaof)
                    '--------------------Move the point back to where the origional lower left point was at real world
                    If CenX < 0 Then
                        CenX = -CenX
                        CenY = -CenY
                        CenZ = -CenZ
                    End If
                    CenY += PltExt.MinPoint.Y
                    CenX += PltExt.MinPoint.X
                    CenZ += PltExt.MinPoint.Z
                    Centroid = New Point3d(CenX, CenY, CenZ)

                Case CentroidMethod.HalfExtents
                    Centroid = SupExtExtents3d.Center(PltExt)

                Case CentroidMethod.AlwaysInside
                    Dim CenStd As Point3d = SupExtExtents3d.Center(PltExt)
                    ' When the centre of the extents falls outside the outline, a horizontal
                    ' segment through it is used to find two crossings and their midpoint.
                    If Not SupGenMath.PntInPoly(CenStd, PltExt, ChkLst, True) Then
                        ' Intersects walks only consecutive pairs, so the outline is closed first
                        ' to test the edge from the last point back to the first.
                        WrkLst = Closed(WrkLst, True)
                        Dim LefPnt As New Point3d(CenStd.X - (SupExtExtents3d.Width(PltExt) * 0.5), CenStd.Y, CenStd.Z)
                        Dim RhtPnt As New Point3d(CenStd.X + (SupExtExtents3d.Width(PltExt) * 0.5), CenStd.Y, CenStd.Z)
                        Dim IntPts As List(Of Point3d) = Intersects(WrkLst, CenStd, LefPnt)
                        ' The left half is tried first and the right half only if the left half
                        ' does not give exactly two crossings. If neither gives two, the extents
                        ' centre is kept even though it is outside.
                        If IntPts.Count <> 2 Then IntPts = Intersects(WrkLst, CenStd, RhtPnt)
                        If IntPts.Count = 2 Then CenStd = HalfWayTo(IntPts(0), IntPts(1))
                    End If

                    ' The Z of this method is always the lowest elevation in the list, wherever
                    ' the X and Y came from.
                    Centroid = New Point3d(CenStd.X, CenStd.Y, SupGenDouble.Minimum(Elevations(ChkLst)))
            End Select
        End If

    End Function

    ''' <summary>
    ''' Creates or removes a matching end point at the end of a list of points.
    ''' </summary>
    ''' <param name="ChkLst">The working list of points.</param>
    ''' <param name="SetCls">Whether to set closed(<c>True</c>) or open(<c>False</c>).</param>
    ''' <param name="ErrDis">The distance of error to check begin and end points by.</param>
    ''' <returns><see cref="List(Of Point3d)"/>: A path with or without the matching end point.</returns>
    <Runtime.CompilerServices.Extension> Public Function Closed(ByVal ChkLst As List(Of Point3d),
                                                  ByVal SetCls As Boolean,
                                                  Optional ByVal ErrDis As Double = 0.00000001) As List(Of Point3d)
        Dim OutLst As New List(Of Point3d)(ChkLst.ToArray)
        ' An empty list throws. A single point equals itself, so SetCls False removes it and
        ' returns an empty list.
        If SetCls Then
            If Not SupGenMath.PntEqual(OutLst(OutLst.Count - 1), OutLst(0), False, ErrDis) Then OutLst.Add(OutLst(0))
        ElseIf SupGenMath.PntEqual(OutLst(OutLst.Count - 1), OutLst(0), False, ErrDis) Then
            OutLst.RemoveAt(OutLst.Count - 1)
        End If
        Return OutLst
    End Function

    ''' <summary>
    ''' Check if any of the points in the List of <see cref="Point3d"/> contained 
    ''' in the List(Of <see cref="Point3d"/>) are within a fuzz distance.
    ''' </summary>
    ''' <param name="PntLst">The list of points to search.</param>
    ''' <param name="ChkPnt">A <see cref="Point3d"/> to check.</param>
    ''' <param name="FuzVal">The difference that <b>could</b> exist even for the most <b>accurate</b> results.</param>
    ''' <returns>Whether the point is contained within the list of points effectively.</returns>
    <Runtime.CompilerServices.Extension> Public Function Contains(ByVal PntLst As List(Of Point3d),
                                                   ByVal ChkPnt As Point3d,
                                                   ByVal FuzVal As Double) As Boolean
        ' Each axis is tested separately with a strict "<", so the match zone is a cube, not a
        ' sphere. A FuzVal of 0 never matches.
        Contains = False
        For P As Integer = 0 To PntLst.Count - 1
            Dim BasPnt As Point3d = PntLst.Item(P)
            If Math.Abs(BasPnt.X - ChkPnt.X) < FuzVal Then
                If Math.Abs(BasPnt.Y - ChkPnt.Y) < FuzVal Then
                    If Math.Abs(BasPnt.Z - ChkPnt.Z) < FuzVal Then
                        Return True
                    End If
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Get a list of point which are in another list.
    ''' </summary>
    ''' <param name="PriLst">The primary List of points to search for duplicates of.</param>
    ''' <param name="SecLst">The secondary List of points to search each through the PriLst.</param>
    ''' <returns>Which points are duplicates in the primary list.</returns>
    <Runtime.CompilerServices.Extension> Public Function Contains(ByVal PriLst As List(Of Point3d),
                                                                 ByVal SecLst As List(Of Point3d)) As List(Of Point3d)
        Contains = New List(Of Point3d)
        ' Every point of PriLst found in SecLst within 1e-8 is returned, repeats included.
        For Each ChkPnt As Point3d In PriLst
            If Contains(SecLst, ChkPnt, 0.00000001) Then Contains.Add(ChkPnt)
        Next
    End Function

    ''' <summary>
    ''' Add a Point3d to the List only if its Indexof the List is -1, else don't.
    ''' </summary>
    ''' <param name="WrkLst">The working List to check if the newly added Point3d already exists or not.</param>
    ''' <param name="ChkPnt">The Point3d to check and possibly, if it Indexof the List is -1, add.</param>
    Public Sub CheckAdd(ByRef WrkLst As List(Of Point3d),
                        ByVal ChkPnt As Point3d)
        ' IndexOf uses Equals, not the fuzz tests used elsewhere in this module.
        If WrkLst.IndexOf(ChkPnt) = -1 Then WrkLst.Add(ChkPnt)
    End Sub

    ''' <summary>
    ''' Whether the area of a List of <see cref="Point3d"/>(s) results in a clockwise or counter-clockwise value.
    ''' </summary>
    ''' <param name="PntLst">List of Point3d to find the direction of.</param>
    ''' <returns><c>True</c> : <see cref="Area(List(Of Point3d))" /> > 0 or <c>False</c> : <see cref="Area(List(Of Point3d))" /> < 0.</returns>
    <Runtime.CompilerServices.Extension> Public Function Clockwise(ByVal PntLst As List(Of Point3d)) As Boolean
        Dim ChkSum As Double = 0
        If PntLst.Count > 2 Then
            ' The same sum as Area with the first point appended to close the loop.
            ' (0,0),(1,0),(1,1),(0,1) sums to -1 and returns False. A list that already repeats
            ' its first point only adds a zero term.
            Dim WrkPts() As Point3d = PntLst.ToArray
            '-----------------------------------------------------------------------------Make sure it's an outline
            ReDim Preserve WrkPts(0 To UBound(WrkPts) + 1)
            WrkPts(UBound(WrkPts)) = WrkPts(0)
            Dim U As UInteger
            For I As UInteger = 0 To UBound(WrkPts) - 1
                U = I + 1
                ChkSum += ((WrkPts(U).X - WrkPts(I).X) * (WrkPts(U).Y + WrkPts(I).Y)) / 2
            Next
        End If
        ' Fewer than three points, or a zero sum from collinear points, return False.
        Clockwise = (ChkSum > 0)
    End Function

    ''' <summary>
    ''' Find the closest <see cref="Point3d"/> in a List to a given <see cref="Point3d"/>.
    ''' </summary>
    ''' <param name="ChkLst">List of points to check the proximity to the point.</param>
    ''' <param name="RefPnt">The given <see cref="Point3d"/> to check against.</param>
    ''' <param name="MinDis">The minimum distance to filter the list down the relative points by.</param>
    ''' <returns>The closet point or the first <see cref="Point3d"/> if there is only one.</returns>
    <Runtime.CompilerServices.Extension> Public Function ClosestTo(ByVal ChkLst As List(Of Point3d),
                                                     ByVal RefPnt As Point3d,
                                                     Optional ByVal MinDis As Double = 0) As Point3d
        ClosestTo = New Point3d
        ' One point is returned even if it lies beyond MinDis.
        If ChkLst.Count = 1 Then
            ClosestTo = ChkLst.Item(0)
        ElseIf ChkLst.Count > 0 Then
            Dim CurDis As Double = Double.MaxValue
            For Each BasPnt As Point3d In ChkLst
                Dim TryDis As Double = DistanceTo(RefPnt, BasPnt, False)
                ' With MinDis above 0, only points within MinDis count. If none qualify, or the
                ' list is empty, the default Point3d at the origin is returned, which looks the
                ' same as a real point there. On a tie, the first point is kept.
                If MinDis > 0 Then
                    If TryDis <= MinDis Then
                        If TryDis < CurDis Then
                            CurDis = TryDis
                            ClosestTo = BasPnt
                        End If
                    End If
                Else
                    If TryDis < CurDis Then
                        CurDis = TryDis
                        ClosestTo = BasPnt
                    End If
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Adds points to a list in evenly spaced increments.
    ''' </summary>
    ''' <param name="ChkLst">List to be densafied, an outline or a line.</param>
    ''' <param name="TarDis">Number to calculate the density with.</param>
    ''' <returns>Densified outline.</returns>
    <Runtime.CompilerServices.Extension> Public Function Densified(ByVal ChkLst As List(Of Point3d),
                                                      ByVal TarDis As Double) As List(Of Point3d)
        Densified = New List(Of Point3d)
        ' Only a flat list is densified. A list whose Z varies returns an empty list.
        If IsFlat(ChkLst) Then
            Dim CurDis As New SortedDictionary(Of Double, Point3d)
            ' The polyline serves only to measure distances along the path. It is never added to a
            ' database and is disposed when the block ends.
            Using OldPly As Polyline = CType(ToPolyline(ChkLst), Polyline)
                '--------------------------------------------Add the existing points to the dictionary of distances
                For Each FndPnt As Point3d In SupExtEntity.GetPoints(OldPly)
                    ' Points are keyed by their distance along the polyline, and the
                    ' SortedDictionary keeps them in path order.
                    Dim CurPnt As Double = OldPly.GetDistAtPoint(FndPnt)
                    If Not CurDis.ContainsKey(CurPnt) Then CurDis.Add(CurPnt, FndPnt)
                Next
                '-----------------------------------------------------------------------Get the new points on the Ply
                Dim NewPnt As List(Of Point3d) = SupExtEntity.Points(OldPly, TarDis)
                '---------------------------------------------------Add to the dictionary of distances the new points
                For Each FndPnt As Point3d In NewPnt
                    Dim NewDis As Double = OldPly.GetDistAtPoint(FndPnt)
                    If Not CurDis.ContainsKey(NewDis) Then CurDis.Add(NewDis, FndPnt)
                Next
            End Using
            ' An original vertex and a new point at the same distance keep only the vertex,
            ' because the vertices were added first.
            For Each BasPnt As KeyValuePair(Of Double, Point3d) In CurDis
                Densified.Add(BasPnt.Value)
            Next
        End If
    End Function

    ''' <summary>
    ''' Draw <see cref="List(Of Point3d)"/>(s) of <see cref="Point3d"/>(s) as <see cref="DBPoint">DBPoints</see>.
    ''' </summary>
    ''' <param name="PntLst">The original points to draw.</param>
    <Runtime.CompilerServices.Extension> Public Sub Draw(ByRef PntLst As List(Of Point3d))
        Dim BegTim As DateTime = Now : SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Creating Point Objects ... ", False) : SupGenSystem.DoEvents()
        ' The caller must already have a transaction running; TopTransaction gives Nothing
        ' otherwise. The new points are committed or dropped with that transaction.
        Dim ActTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.TopTransaction
        Dim MspSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)
        For Each BasPnt As Point3d In PntLst
            Using NewPnt As New DBPoint(BasPnt)
                NewPnt.SetDatabaseDefaults()
                MspSpc.AppendEntity(NewPnt)
                ' The DBPoint is disposed right after it is handed to the transaction, which from
                ' then on holds the object in the database.
                ActTrn.AddNewlyCreatedDBObject(NewPnt, True)
            End Using
        Next
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Creating Point Objects ... " & Now.Subtract(BegTim).TotalSeconds.ToString("0.000 Seconds"), True) : SupGenSystem.DoEvents()
    End Sub

    ''' <summary>
    ''' Compares the <see cref="Point3d"/> Is within the bounds <see cref="PntLst"/>.
    ''' </summary>
    ''' <param name="BndPts">Makes the list of <see cref="Point3d"/> outline in the function bounds.</param>
    ''' <param name="ChkPnt"><see cref="Point3d"/> to test if inside <paramref name="BndPts"/>.</param>
    ''' <returns><c>True</c> : If the <see cref="Point3d"/> is inside <b><c>False</c></b> if outside.</returns>
    <Runtime.CompilerServices.Extension> Public Function Encloses(ByVal BndPts As List(Of Point3d),
                                                     ByVal ChkPnt As Point3d) As Boolean
        Encloses = False
        ' A point within 0.0001 of any vertex on every axis returns False without the crossing
        ' test. The bounding vertices themselves therefore never count as enclosed.
        If Not Contains(BndPts, ChkPnt, 0.0001) Then
            ' J starts at the last index so the first edge tested runs from the last point to the
            ' first. This works whether or not the list repeats its first point at the end.
            Dim J As Integer = BndPts.Count - 1
            For I = 0 To BndPts.Count - 1
                ' The half-open test (one end below, the other at or above) counts a crossing
                ' through a shared vertex only once. It also skips horizontal edges, so the
                ' division on the next line never has equal Y values.
                If (BndPts(I).Y < ChkPnt.Y AndAlso BndPts(J).Y >= ChkPnt.Y) OrElse (BndPts(J).Y < ChkPnt.Y AndAlso BndPts(I).Y >= ChkPnt.Y) Then
                    ' X of the edge at the check point's Y. Each crossing to the left of the point
                    ' flips the result (even-odd rule). Square (0,0),(10,0),(10,10),(0,10) with
                    ' point (5,5): only the edge at X 0 is to the left, so the result is True.
                    If BndPts(I).X + (ChkPnt.Y - BndPts(I).Y) / (BndPts(J).Y - BndPts(I).Y) * (BndPts(J).X - BndPts(I).X) < ChkPnt.X Then Encloses = Not Encloses
                End If
                J = I
            Next
        End If
    End Function

    ''' <summary>
    ''' Whether one List of <see cref="Point3d"/>(s) Encloses another <see cref="List(Of Point3d)"/>.
    ''' </summary>
    ''' <param name="OutLst">Makes the outline of the containing 3D polygon.</param>
    ''' <param name="ChkLst">Makes the list of points which must all be within the <see cref="OutLst"/> to return <c>True</c>.</param>
    ''' <returns>Whether <see cref="ChkLst"/> is contained by the <see cref="OutLst"/>.</returns>
    <Runtime.CompilerServices.Extension> Public Function Encloses(ByVal OutLst As List(Of Point3d),
                                                     ByVal ChkLst As List(Of Point3d)) As Boolean
        ' An empty ChkLst returns True.
        Encloses = True
        For Each BasPnt As Point3d In ChkLst
            If Not OutLst.Encloses(BasPnt) Then
                Return False
            End If
        Next
    End Function

    ''' <summary>
    ''' Whether a given <see cref="Point3d"/> resides inside or outside a polygon.
    ''' </summary>
    ''' <param name="ChkLst">Makes the polygon to determine if the <see cref="Point3d"/> is within.</param>
    ''' <param name="ChkPnt">The <see cref="Point3d"/> in question.</param>
    ''' <param name="CntEdg">If <c>True</c> will Return <c>True</c> on Edge as contained, Else Return <c>False</c>.</param>
    ''' <returns><c>True</c> : <see cref="Point3d"/> is inside <paramref name="ChkLst"/> - ELSE - <c>False</c> : if outside <paramref name="ChkLst"/></returns>
    <Runtime.CompilerServices.Extension> Public Function Encloses(ByVal ChkLst As List(Of Point3d),
                                                     ByVal ChkPnt As Point3d,
                                                     ByVal CntEdg As Boolean) As Boolean
        Dim OutLmt As Extents3d = SupExtPoint3d.Extents(ChkLst)
        Return SupGenMath.PntInPoly(ChkPnt, OutLmt, ChkLst, CntEdg)
    End Function

    ''' <summary>
    ''' Returns a List of <seealso cref="[Double]"/>(s) from a List of <see cref="Point3d"/>, ChkLst.
    ''' </summary>
    ''' <param name="ChkLst">The list to return just the elevation values from.</param>
    ''' <returns>This List of elevation values.</returns>
    <Runtime.CompilerServices.Extension> Public Function Elevations(ByVal ChkLst As List(Of Point3d)) As List(Of Double)
        Elevations = New List(Of Double)(ChkLst.Count)
        For Each ChkPnt As Point3d In ChkLst
            Elevations.Add(ChkPnt.Z)
        Next
    End Function

    ''' <summary>
    ''' Returns the <see cref="Point3d"/>(s) from a List of <see cref="Point3d"/> if there are two, and items 1 thru n-1 if there are more than two.
    ''' </summary>
    ''' <param name="PrcPts">Processing <see cref="List(Of Point3d)"/></param>
    ''' <returns>First and last <see cref="Point3d"/>(s) for two <see cref="Point3d"/>(s) and interior <see cref="Point3d"/>(s) otherwise.</returns>
    <Runtime.CompilerServices.Extension> Public Function EndsStriped(ByVal PrcPts As List(Of Point3d)) As List(Of Point3d)
        EndsStriped = New List(Of Point3d)
        '-----------------------------If there are fewer than two nothing will be returned because there is no middle
        If PrcPts.Count = 2 Then
            ' Two points return the same list object, not a copy, so changing one changes the
            ' other. Fewer than two points return an empty list.
            EndsStriped = PrcPts
        ElseIf PrcPts.Count > 2 Then
            For P As Integer = 1 To PrcPts.Count - 2
                EndsStriped.Add(PrcPts.Item(P))
            Next
        End If
    End Function

    ''' <summary>
    ''' Compares the last <see cref="Point3d"/> of a <see cref="List(Of Point3d)"/> to a given <see cref="Point3d"/>.
    ''' </summary>
    ''' <param name="PntLst">Main set of <see cref="Point3d"/>s in the order they were added.</param>
    ''' <param name="ChkPnt"><see cref="Point3d"/> to determine if the <see cref="List(Of Point3d)"/> ends with it.</param>
    ''' <returns>Boolean :True if the last <see cref="Point3d"/> of the <see cref="List(Of Point3d)"/> is <paramref name="ChkPnt"/>.</returns>
    <Runtime.CompilerServices.Extension> Public Function EndsWith(ByVal PntLst As List(Of Point3d),
                                                                  ByVal ChkPnt As Point3d) As Boolean
        If PntLst.Count > 0 Then
            ' Equals is used, not a fuzz test.
            Return PntLst.Item(PntLst.Count - 1).Equals(ChkPnt)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Find the MinPoint and MaxPoint of a List of <see cref="Point3d"/>(s).
    ''' </summary>
    ''' <param name="ChkLst">List of <see cref="Point3d"/>(s) to check.</param>
    ''' <returns>The <see cref="Extents3d"/> of the <paramref name="ChkLst"/>.</returns>
    <Runtime.CompilerServices.Extension> Public Function Extents(ByVal ChkLst As List(Of Point3d)) As Extents3d
        Extents = New Extents3d
        For Each ChkPnt As Point3d In ChkLst
            Extents.AddPoint(ChkPnt)
        Next
    End Function

    ''' <summary>
    ''' First member of a List of <see cref="Point3d"/>.
    ''' </summary>
    ''' <param name="ChkLst">A List of <see cref="Point3d"/> to find the first member.</param>
    ''' <returns>The starting vertex.</returns>
    <Runtime.CompilerServices.Extension> Public Function First(ByVal ChkLst As List(Of Point3d)) As Point3d
        Return ChkLst(0)
    End Function


    ''' <summary>
    ''' Flattens the <see cref="List(Of Point3d)"/>. The <see cref="Point3d.Z"/> will all be equal to <paramref name="NewElv"/>.
    ''' </summary>
    ''' <param name="ChkPts">Working list of <see cref="Point3d"/>(s) to flatten.</param>
    ''' <param name="NewElv">The <see cref="Double"/> value of the new <see cref="Point3d.Z"/>.</param>
    <Runtime.CompilerServices.Extension> Public Sub Flatten(ByRef ChkPts As List(Of Point3d),
                                                            Optional ByVal NewElv As Double = 0)
        Dim CutPnt As New List(Of Point3d)
        For Each BasPnt As Point3d In ChkPts
            CutPnt.Add(New Point3d(BasPnt.X, BasPnt.Y, NewElv))
        Next
        ChkPts = New List(Of Point3d)(CutPnt.ToArray)
    End Sub

    ''' <summary>
    ''' Return a <see cref="List(Of Point3d)"/> of <see cref="Point3d"/> which are at a constant <see cref="Point3d.Z"/>, <paramref name="NewElv"/>. 
    ''' </summary>
    ''' <param name="PrcPts">The working <see cref="List(Of Point3d)"/>.</param>
    ''' <param name="NewElv">The <see cref="Double"/> value that <see cref="Point3d.Z"/> will bw set to.</param>
    <Runtime.CompilerServices.Extension> Public Function Flattened(ByVal PrcPts As List(Of Point3d),
                                                                   Optional ByVal NewElv As Double = 0) As List(Of Point3d)
        Flattened = New List(Of Point3d)
        For Each BasPnt As Point3d In PrcPts
            Flattened.Add(New Point3d(BasPnt.X, BasPnt.Y, NewElv))
        Next
    End Function

    ''' <summary>
    ''' Grade a <see cref="List(Of Point3d)"/> so the <see cref="Point3d.Z"/> is according to how far it is along the total length.
    ''' </summary>
    ''' <param name="PrcLst">The list of <see cref="Point3d"/> to grade.</param>
    ''' <param name="BegIdx">The index to begin at.</param>
    ''' <param name="EndIdx">The index to end at.</param>
    ''' <returns>
    ''' Whether the elevations were changed.
    ''' </returns>
    <Runtime.CompilerServices.Extension> Public Function GradeAll(ByRef PrcLst As List(Of Point3d),
                                                     Optional ByVal BegIdx As Integer = 0,
                                                     Optional ByVal EndIdx As Integer = -1) As Boolean

        ' When EndIdx is -1 it means the last index. IIf evaluates both branches, which is
        ' harmless here.
        EndIdx = CInt(IIf(EndIdx = -1, PrcLst.Count - 1, EndIdx))
        Dim BegElv As Double = PrcLst(BegIdx).Z
        Dim EleDif As Double = PrcLst(EndIdx).Z - BegElv
        Dim TotDis As Double = 0
        ' Total horizontal length between BegIdx and EndIdx, following every point in between. A
        ' zero total makes the ratio below NaN.
        For I = BegIdx To EndIdx - 1
            TotDis += SupGenMath.Distance(PrcLst(I), PrcLst(I + 1), False)
        Next
        Dim PrvDis As Double = 0
        ' The points from BegIdx to EndIdx - 1 get Z by their running distance along the path. The
        ' point at EndIdx keeps its own Z, which is the target. Stations 0, 30 and 100 with Z 10
        ' and 20 at the ends give the middle point 10 + 10 * 0.3 = 13.
        For I = BegIdx To EndIdx - 1
            Dim DisPer As Double = PrvDis / TotDis
            Dim DisEle As Double = EleDif * DisPer
            Dim NewElv As Double = BegElv + DisEle
            PrcLst(I) = New Point3d(PrcLst(I).X, PrcLst(I).Y, NewElv)
            PrvDis += SupGenMath.Distance(PrcLst(I), PrcLst(I + 1), False)
        Next
        Return True

    End Function

    ''' <summary>
    ''' Finds the highest and lowest <see cref="Point3d"/> in a given <see cref="List(Of Point3d)"/>
    ''' </summary>
    ''' <param name="WrkLst"><see cref="List(Of Point3d)"/> to check for the highest and lowest <see cref="Point3d"/>.</param>
    ''' <returns>Highest and lowest <see cref="Point3d"/> in <paramref name="WrkLst"/></returns>
    <Runtime.CompilerServices.Extension> Public Function HighLow(ByVal WrkLst As List(Of Point3d)) As List(Of Point3d)
        ' The result is always (lowest, highest). An empty list returns the two sentinel points
        ' with Z at Double.MaxValue and Double.MinValue. On a tie, the first point is kept.
        Dim LowPnt As New Point3d(0, 0, Double.MaxValue)
        Dim HghPnt As New Point3d(0, 0, Double.MinValue)
        For Each BasPnt As Point3d In WrkLst
            If BasPnt.Z < LowPnt.Z Then LowPnt = BasPnt
            If BasPnt.Z > HghPnt.Z Then HghPnt = BasPnt
        Next
        Return New List(Of Point3d) From {LowPnt, HghPnt}
    End Function

    ''' <summary>
    ''' Find a Convex hull around this set of <see cref="Point3d"/>(s) using Graham Scan.
    ''' </summary>
    ''' <param name="PntLst">List to find the convex hull of.</param>
    ''' <returns>The set of <see cref="Point3d"/>(s) that are outermost at the least angle to the starting point.</returns>
    ''' <remarks>For all sets of less than three this will return either the first item,
    ''' the first and last items or the three items that make a concave pointing inward.</remarks>
    <Runtime.CompilerServices.Extension> Public Function HullGraham(ByVal PntLst As List(Of Point3d)) As List(Of Point3d)
        ' The four extreme points from InteriorPts form a loop, and no point strictly inside that
        ' loop can be on the hull. Dropping those points first shrinks the set the angle search
        ' has to scan.
        Dim IntPts As List(Of Point3d) = Closed(InteriorPts(PntLst), True)
        Dim OutLst As List(Of Point3d) = RemoveInside(PntLst, IntPts)
        '──────────────────────────────────────────────────────sort the points by angle around the lowest left point
        Dim Pivot As Point3d = OutLst(0)
        ' The pivot is the lowest point, with the leftmost taken on a tie in Y. It is certain to
        ' be on the hull.
        For Each StrPnt As Point3d In OutLst
            If StrPnt.Y < Pivot.Y OrElse StrPnt.Y = Pivot.Y AndAlso StrPnt.X < Pivot.X Then
                Pivot = StrPnt
            End If
        Next
        Dim OutGrm As Double = 0
        HullGraham = New List(Of Point3d)
        HullGraham.Add(Pivot)
        OutLst.Remove(Pivot)
        '──────────────────────────────────────────────────────────────────────grab the first point at the lowest angle
        Do
            Pivot = OutLst.Item(0)
            ' 3600 is above any real HullAngle value. Any candidate found replaces it.
            Dim SmaAng As Double = 3600
            '----------------------------------------------Grab the last point to determine if this is a convex point
            Dim LstPnt As Point3d = HullGraham.Item(HullGraham.Count - 1)
            For Each Basint As Point3d In OutLst
                Dim BasAng As Double = HullAngle(CInt(LstPnt.X), CInt(LstPnt.Y), CInt(Basint.X), CInt(Basint.Y))
                ' Only directions at or beyond the last turn angle (OutGrm) are candidates. The
                ' hull therefore keeps turning one way as it is walked.
                If BasAng >= OutGrm AndAlso SmaAng > BasAng Then
                    SmaAng = BasAng
                    Pivot = Basint
                End If
            Next
            '---------------------------------------------If the check point is a left turn, that point is defining and bounds
            Dim ChkVal As Double = HullAngle(CInt(LstPnt.X), CInt(LstPnt.Y), CInt(HullGraham.Item(0).X), CInt(HullGraham.Item(0).Y))
            ' The walk ends once heading back to the first hull point is no larger a turn than the
            ' best remaining candidate. Every point still in OutLst then lies inside.
            If ChkVal >= OutGrm AndAlso SmaAng >= ChkVal Then Exit Do
            '─────────────────────────────────────────────────if the check point is a right turn that is not a bound
            HullGraham.Add(Pivot)
            OutLst.Remove(Pivot)
            OutGrm = SmaAng
        Loop Until OutLst.Count = 0

    End Function

    ''' <summary>
    ''' Find a Convex hull around this set of <see cref="Point3d"/>(s) using Jarvis March.
    ''' </summary>
    ''' <param name="PntLst">List to find the convex hull of.</param>
    ''' <returns>The set of <see cref="Point3d"/>(s) that make the hull.</returns>
    ''' <remarks>For all sets of less than three this will return either the first item,
    ''' the first and last items or the three items that make a concave pointing inward.</remarks>
    <Runtime.CompilerServices.Extension> Public Function HullJarvis(ByVal PntLst As List(Of Point3d)) As List(Of Point3d)
        Dim IntPts As List(Of Point3d) = Closed(InteriorPts(PntLst), True)
        Dim OutLst As List(Of Point3d) = RemoveInside(PntLst, IntPts)
        '──────────────────────────────────────────────────────Start from the leftmost point
        Dim CurBas As New Point3d
        ' The start is the point with the smallest X, the first one on a tie. The smallest X is
        ' always on the hull.
        Dim HldPnt As Double = Double.MaxValue
        For Each CurPnt As Point3d In OutLst
            If CurPnt.X < HldPnt Then
                HldPnt = CurPnt.X
                CurBas = CurPnt
            End If
        Next
        Dim Categorize As Boolean = False
        Dim TryLst As New List(Of Point3d)
        TryLst.Add(CurBas) : Dim SavIdx As Integer = 0
        '──────────────────────────────────────────────────────Grab the first point at the lowest angle to check against
        Dim ZerPnt As Point3d = SupGenMath.PntPolar(TryLst(TryLst.Count - 1), 0, 1, Double.MinValue)
        ' Gift wrapping: each pass picks the point at the smallest angle from the reference
        ' ZerPnt, measured at the newest hull point. ZerPnt starts one unit from the start at
        ' azimuth 0.
        Do
            SavIdx = -1
            Dim CurAng As Double = 0
            Dim HldAng As Double = 360
            For P As Integer = 0 To OutLst.Count - 1
                ' The current hull point and the reference point are skipped; comparing either
                ' with itself gives no usable angle.
                If Not SupGenMath.PntEqual(OutLst(P), TryLst(TryLst.Count - 1), False, 1.0E-8) AndAlso Not SupGenMath.PntEqual(OutLst(P), ZerPnt, False, 1.0E-8) Then
                    CurAng = SupGenMath.Angle3P(TryLst(TryLst.Count - 1), ZerPnt, OutLst(P), True)
                    If CurAng < HldAng Then
                        HldAng = CurAng
                        SavIdx = P
                    End If
                End If
            Next
            If SavIdx > -1 Then
                ' Reaching the start point again closes the hull, and it is not added a second
                ' time. The loop also ends when no candidate was found.
                If Not SupGenMath.PntEqual(OutLst(SavIdx), TryLst(0), True, 1.0E-8) Then '----------------------------add the point
                    '-----------------------------------------------------And make this next the zero to start from there
                    ZerPnt = TryLst(TryLst.Count - 1)
                    ' The previous hull point becomes the reference, so the next angle is measured
                    ' against the edge just walked.
                    TryLst.Add(OutLst(SavIdx))
                Else
                    Categorize = True
                End If
            Else
                Categorize = True
            End If
        Loop Until Categorize
        Return TryLst
    End Function

    ''' <summary>
    ''' Get the first index in a List of the indexof of the <see cref="Point2d"/> compared to the X and Y of a given List(s) of <see cref="Point3d"/>.
    ''' </summary>
    ''' <param name="ChkLst">The given <see cref="List(Of Point3d)"/> to compare to <paramref name="FndPnt"/>.</param>
    ''' <param name="FndPnt">The <see cref="Point2d"/> to try to find the indexof in a <see cref="List(Of Point3d)"/></param>
    ''' <returns>The indexof the first matching <see cref="Point3d"/> to <paramref name="FndPnt"/> in the <see cref="List(Of Point3d)"/>.</returns>
    <Runtime.CompilerServices.Extension> Public Function IndexOf(ByVal ChkLst As List(Of Point3d),
                                                                 ByVal FndPnt As Point2d) As Integer
        ' Only X and Y are compared, each within 1e-8. The result is -1 when nothing matches.
        Dim FndIdx As Long = -1
        For I = 0 To ChkLst.Count - 1
            If SupGenDouble.FuzzEqual(ChkLst(I).X, FndPnt.X, 1.0E-8) Then
                If SupGenDouble.FuzzEqual(ChkLst(I).Y, FndPnt.Y, 1.0E-8) Then
                    FndIdx = I
                    Exit For
                End If
            End If
        Next
        Return CInt(FndIdx)
    End Function

    ''' <summary>
    ''' Insert a Point3d into a list and adjust the list appropriately.
    ''' </summary>
    ''' <param name="ChkPts">The working list of points.</param>
    ''' <param name="InsPnt">The new item added.</param>
    <Runtime.CompilerServices.Extension> Public Function InsertOnline(ByRef ChkPts As List(Of Point3d),
                                                         ByVal InsPnt As Point3d) As Boolean

        Dim IsDone As Boolean = False
        ' Only the first segment that matches gets the point, inserted after that segment's start.
        For P As Integer = 0 To ChkPts.Count - 2
            Dim TotAzi As Double = CDbl(SupGenMath.Azimuth(ChkPts(P + 0), ChkPts(P + 1)))
            Dim TotDis As Double = CDbl(SupGenMath.Distance(ChkPts(P + 0), ChkPts(P + 1), False))
            Dim InsAzi As Double = SupGenMath.Azimuth(ChkPts(P + 0), InsPnt)
            Dim InsDis As Double = SupGenMath.Distance(ChkPts(P + 0), InsPnt, False)
            ' The point must leave the segment start within 0.0001 of the segment's azimuth and be
            ' closer than the segment's end.
            If SupGenDouble.FuzzEqual(TotAzi, InsAzi, 0.0001) And InsDis < TotDis Then
                ChkPts.Insert(P + 1, InsPnt)
                IsDone = True
                Exit For
            End If
        Next
        Return IsDone

    End Function

    ''' <summary>
    ''' Find the INNER most <see cref="Point3d"/>(s) of a given <see cref="List(Of Point3d)"/>
    ''' </summary>
    ''' <param name="PntLst">The list of points to function on.</param>
    ''' <returns>The <see cref="List(Of Point3d)"/> of <see cref="Point3d"/>(s) </returns>
    <Runtime.CompilerServices.Extension> Public Function InteriorPts(ByVal PntLst As List(Of Point3d)) As List(Of Point3d)
        ' Each pick keeps the first point reaching the best score. The four scores are: the
        ' largest Y - X (upper left), the smallest X + Y (lower left), the largest X - Y (lower
        ' right) and the largest X + Y (upper right).
        Dim BstNE As Point3d = PntLst.Item(0)
        Dim BstSE As Point3d = PntLst.Item(0)
        Dim BstSW As Point3d = PntLst.Item(0)
        Dim BstNW As Point3d = PntLst.Item(0)
        For N As Integer = 0 To PntLst.Count - 1
            Dim ChkPnt As Point3d = PntLst.Item(N)
            If ((-(ChkPnt.X) - (ChkPnt.Y)) > (-(BstNE.X) - (BstNE.Y))) Then BstNE = ChkPnt
            If ((ChkPnt.X) - (ChkPnt.Y)) > (BstSE.X - BstSE.Y) Then BstSE = ChkPnt
            If ((-(ChkPnt.X) + (ChkPnt.Y)) > (-(BstSW.X) + (BstSW.Y))) Then BstSW = ChkPnt
            If ((ChkPnt.X) + (ChkPnt.Y)) > (BstNW.X + BstNW.Y) Then BstNW = ChkPnt
        Next
        ' The order is upper left, lower left, lower right, upper right, a loop in one direction.
        ' Closed can then turn it into a polygon without the edges crossing.
        Return New List(Of Point3d)(New Point3d() {(BstSW), (BstNE), (BstSE), (BstNW)})
    End Function

    ''' <summary>
    ''' Get the <see cref="Extents3d"/> that lies within the <see cref="InteriorPts"/> of the given points.
    ''' </summary>
    ''' <param name="PntLst">List of <see cref="Point3d"/>s</param>
    ''' <returns>A <see cref="Extents3d"/>.</returns>
    <Runtime.CompilerServices.Extension> Public Function InteriorExt(ByVal PntLst As List(Of Point3d)) As Extents3d
        Dim IntPts As List(Of Point3d) = InteriorPts(PntLst)
        ' The box is the part inside all four extreme points. MinX is the larger of the two
        ' left-side X values and MaxX the smaller of the two right-side ones; the same applies to
        ' Y for the lower and upper pairs. Z is always 0.
        Dim MinX As Double = IntPts.Item(1).X
        Dim MinY As Double = IntPts.Item(1).Y
        Dim MaxX As Double = IntPts.Item(2).X
        If MinY < IntPts.Item(2).Y Then MinY = IntPts.Item(2).Y
        If MaxX > IntPts.Item(3).X Then MaxX = IntPts.Item(3).X
        Dim MaxY As Double = IntPts.Item(3).Y
        If MinX < IntPts.Item(0).X Then MinX = IntPts.Item(0).X
        If MaxY > IntPts.Item(0).Y Then MaxY = IntPts.Item(0).Y
        Return New Extents3d(New Point3d(MinX, MinY, 0), New Point3d(MaxX, MaxY, 0))
    End Function

    ''' <summary>
    ''' Find any and all intersection points on active coordinate layer of a given <see cref="List(Of Point3d)"/>
    ''' and a given Line defined by two <see cref="Point3d"/>.
    ''' </summary>
    ''' <param name="ChkLst">Path to check for intersections at.</param>
    ''' <param name="PriPnt">First side of the Line.</param>
    ''' <param name="SecPnt">Second side of the Line.</param>
    ''' <returns>All intersection points.</returns>
    <Runtime.CompilerServices.Extension> Public Function Intersects(ByVal ChkLst As List(Of Point3d),
                                                       ByVal PriPnt As Point3d,
                                                       ByVal SecPnt As Point3d) As List(Of Point3d)
        Intersects = New List(Of Point3d)
        Dim FndPnt As New Point3d
        ' The return codes of PntIntDirDir accepted here as a crossing are 1, 3 and 4.
        Dim IntVal As New List(Of Integer)({1, 3, 4})
        For P As Integer = 0 To ChkLst.Count - 2
            Dim RetInt As Integer = SupGenMath.PntIntDirDir(PriPnt, SecPnt, ChkLst(P), ChkLst(P + 1), FndPnt)
            If IntVal.Contains(RetInt) Then
                ' The exact Contains test drops a crossing at a vertex shared by two segments, so
                ' it is counted once.
                If Not Intersects.Contains(FndPnt) Then Intersects.Add(FndPnt)
            End If
        Next
    End Function

    ''' <summary>
    ''' Compares whether the first and last point in the <see cref="List(Of Point3d)"/> ChkLst are equal.
    ''' </summary>
    ''' <param name="ChkLst">List to check for closing.</param>
    ''' <returns>Whether the list is closed.</returns>
    <Runtime.CompilerServices.Extension> Public Function IsClosed(ByVal ChkLst As List(Of Point3d)) As Boolean
        ' An empty list throws here.
        Return SupGenMath.PntEqual(ChkLst.Item(ChkLst.Count - 1), ChkLst.Item(0), False, 1.0E-8)
    End Function

    ''' <summary>
    ''' Find whether all <see cref="Point3d"/>(s) in a <see cref="List(Of Point3d)"/> have the same Z value.
    ''' </summary>
    ''' <param name="ChkLst">The List of <see cref="Point3d"/>(s) to test for flatness.</param>
    ''' <param name="RndDec">The decimal to round the elevation values by.</param>
    ''' <returns>Whether all the points in the List are at the same <see cref="Point3d.Z"/>.</returns>
    <Runtime.CompilerServices.Extension> Public Function IsFlat(ByVal ChkLst As List(Of Point3d),
                                                                Optional ByVal RndDec As Integer = -1) As Boolean
        IsFlat = True
        If ChkLst.Count > 1 Then
            ' With RndDec at -1, the Z values must be exactly equal; otherwise each value is
            ' rounded to RndDec first. Zero or one point counts as flat.
            If RndDec = -1 Then
                Dim SavVal As Double = ChkLst.Item(0).Z
                For Each ChkPnt As Point3d In ChkLst
                    If Math.Abs(ChkPnt.Z - SavVal) > 0 Then
                        IsFlat = False
                        Exit For
                    End If
                Next
            Else
                Dim SavVal As Double = SupGenDouble.RoundTo(ChkLst.Item(0).Z, RndDec)
                For Each ChkPnt As Point3d In ChkLst
                    If Math.Abs(SupGenDouble.RoundTo(ChkPnt.Z, RndDec) - SavVal) > 0 Then
                        IsFlat = False
                        Exit For
                    End If
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Last member of a List of <see cref="Point3d"/>.
    ''' </summary>
    ''' <param name="ChkLst">A List of <see cref="Point3d"/> find the last member of.</param>
    ''' <returns>The ending vertex.</returns>
    <Runtime.CompilerServices.Extension> Public Function Last(ByVal ChkLst As List(Of Point3d)) As Point3d
        Return ChkLst(ChkLst.Count - 1)
    End Function

    ''' <summary>
    ''' Returns a <see cref="[Double]"/> value which is the total distance around the <see cref="Point3d"/> path.
    ''' </summary>
    ''' <param name="ChkLst">The path to find the sum of the lengths of the sides.</param>
    ''' <returns>This <see cref="Double"/> length.</returns>
    <Runtime.CompilerServices.Extension> Public Function Length(ByVal ChkLst As List(Of Point3d),
                                                                Optional ByVal SlpDis As Boolean = False) As Double
        Dim DisVal As Double = 0
        ' Consecutive points only; the edge back to the first point is added only if the list
        ' repeats it at the end. (0,0),(3,4),(3,10) gives 5 + 6 = 11.
        If ChkLst.Count > 1 Then
            For P As Integer = 0 To ChkLst.Count - 2
                DisVal += DistanceTo(ChkLst(P), ChkLst(P + 1), SlpDis)
            Next
        End If
        Return DisVal
    End Function

    ''' <summary>
    ''' Move a list of points in a given path.
    ''' </summary>
    <Runtime.CompilerServices.Extension> Public Function Moved(ByVal PrcPts As List(Of Point3d),
                                                   ByVal OfsVec As Vector3d) As List(Of Point3d)

        '---------------------------------------------------------------------Initialize the outgoing <c>List</c>
        Moved = New List(Of Point3d)
        For Each BasPnt As Point3d In PrcPts
            Moved.Add(BasPnt.Add(OfsVec))
        Next
    End Function

    ''' <summary>
    ''' Unclose a <see cref="List(Of Point3d)"/> by eliminating the last <see cref="Point3d"/> if it is equal to the first <see cref="Point3d"/> <paramref name="ChkLst"/>.
    ''' </summary>
    ''' <param name="ChkLst">Input list to fix.</param>
    ''' <returns>New eliminated closed end.</returns>
    <Runtime.CompilerServices.Extension> Public Function Opened(ByVal ChkLst As List(Of Point3d)) As List(Of Point3d)
        Dim OutLst As New List(Of Point3d)(ChkLst.ToArray)
        If SupGenMath.PntEqual(OutLst(OutLst.Count - 1), OutLst(0), False, 1.0E-8) Then OutLst.RemoveAt(OutLst.Count - 1)
        Return OutLst
    End Function

    ''' <summary>
    ''' Takes a list of points and returns the points in the sequential
    ''' order used to create a polyline.
    ''' </summary>
    ''' <param name="ChkPts">List to check.</param>
    ''' <returns>Ordered list.</returns>
    <Runtime.CompilerServices.Extension> Public Function Ordered(ByRef ChkPts As List(Of Point3d)) As List(Of Point3d)
        '----------------------------------------------------------------------------Initialize the return list
        '------------------------------------------------------------------------------Grab the first point off
        Ordered = New List(Of Point3d)
        ' The result is built from both ends. Each pass takes the nearest remaining point to
        ' either end and puts it on that end.
        Dim BasPnt As Point3d = ChkPts(0)
        Ordered.Add(BasPnt)
        ' ChkPts is passed ByRef and is emptied by this function; callers who need the input
        ' afterwards must pass a copy. An empty list throws here.
        ChkPts.Remove(BasPnt)
        While ChkPts.Count > 0
            Dim LstPos As Integer = 0
            Dim NexPnt As New Point3d
            Dim NexDis As Double = Double.MaxValue
            For Each BasPnt In ChkPts
                '-----------------------------------------------------------------------------Get the two distances
                Dim BegDis As Double = DistanceTo(BasPnt, Ordered(0), False)
                Dim EndDis As Double = DistanceTo(BasPnt, Ordered(Ordered.Count - 1), False)
                '------------------------------Select which distance is shortest to add to the right end point list
                If BegDis < EndDis Then
                    If BegDis < NexDis Then
                        LstPos = -1
                        NexPnt = BasPnt
                        NexDis = BegDis
                    End If
                ElseIf EndDis < NexDis Then
                    LstPos = 1
                    NexPnt = BasPnt
                    NexDis = EndDis
                End If
            Next
            ' An equal distance to both ends adds the point at the end of the list.
            If LstPos = -1 Then
                Ordered.Insert(0, NexPnt)
            Else
                Ordered.Add(NexPnt)
            End If
            ChkPts.Remove(NexPnt)
        End While

    End Function

    ''' <summary>
    ''' Find and remove duplicate points in a <see cref="List(Of Point3d)"/> regardless of order.
    ''' </summary>
    ''' <param name="ChkPts">The working List of <see cref="Point3d"/>.</param>
    ''' <param name="KepOrd">Whether to keep the order or not.</param>
    <Runtime.CompilerServices.Extension> Public Sub PurgeDups(ByRef ChkPts As List(Of Point3d),
                                                              Optional ByVal KepOrd As Boolean = False)
        If ChkPts.Count > 1 Then
            '-----------------------------------------------------------------------Order the points by X then Y
            '-----------------------------------------------------------------------Get only the unique points
            Dim FrsLst As New List(Of Point3d)(ChkPts)
            ' Point3dByXY ignores Z, so points that share X and Y sort next to each other in no
            ' fixed Z order.
            FrsLst.Sort(AddressOf Point3dByXY)
            Dim SecLst As List(Of Point3d) = New List(Of Point3d)(New Point3d() {FrsLst(0)})
            Dim PrvPnt As Point3d = SecLst(0)
            ' The first point was already put in SecLst, so it matches PrvPnt and is skipped once.
            For Each ChkPnt As Point3d In FrsLst
                If Not ChkPnt.Equals(PrvPnt) Then
                    SecLst.Add(ChkPnt)
                    PrvPnt = ChkPnt
                End If
            Next
            '-------------------------------------------------------------Check to see if there are duplicates at all
            If SecLst.Count < FrsLst.Count Then
                '-------------------------------------------------------------------If the order is important then do this
                If KepOrd Then
                    Dim TrdLst As New List(Of Point3d)(SecLst.Count)
                    For Each BasPnt As Point3d In ChkPts
                        If SecLst.Remove(BasPnt) Then TrdLst.Add(BasPnt)
                    Next
                    ChkPts = TrdLst
                Else
                    ' Without KepOrd, the list comes back sorted by X then Y. When no duplicates
                    ' were found, the list is left as it was, unsorted, whatever KepOrd is.
                    ChkPts = SecLst
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Remove any sequential duplicate <see cref="Point3d"/>(s).
    ''' </summary>
    ''' <param name="ChkPts">This Path.</param>
    <Runtime.CompilerServices.Extension> Public Sub PurgeSequential(ByRef ChkPts As List(Of Point3d))
        '------------------------------------------------------------------------------If there is more than one point
        If ChkPts.Count > 1 Then
            '-----------------------------------------Check the relative positions to start from the first to the last
            Dim RbdLst As New List(Of Point3d)
            ' Only adjacent repeats are removed, tested with exact Equals. A last point equal to
            ' the first is kept unless the two are adjacent.
            RbdLst.Add(ChkPts(0))
            For Each ChkPnt As Point3d In ChkPts
                '----------------------------------------------------------------------------Get rid of the duplicates
                If Not ChkPnt.Equals(RbdLst(RbdLst.Count - 1)) Then RbdLst.Add(ChkPnt)
            Next
            ChkPts = RbdLst
        End If

    End Sub

    ''' <summary>
    ''' Removes zero'ed <see cref="Point3d.Z"/> <see cref="Point3d"/>s from a List.
    ''' </summary>
    ''' <param name="ChkPts">This List.</param>
    <Runtime.CompilerServices.Extension> Public Sub PurgeZero(ByRef ChkPts As List(Of Point3d))
        If ChkPts.Count > 0 Then
            Dim ChkLst As New List(Of Point3d)
            For Each ChkPnt As Point3d In ChkPts
                ' Only a Z of exactly 0 is removed.
                If Not ChkPnt.Z.Equals(0.0) Then ChkLst.Add(ChkPnt)
            Next
            ChkPts = ChkLst
        End If
    End Sub

    ''' <summary>
    ''' Remove <see cref="Point3d"/>(s) from the Point
    ''' Inline ONLY after the first and last, allow saved points
    ''' from inline removal.
    ''' </summary>
    ''' <param name="PntLst">The list of <see cref="Point3d"/>(s) to check for inline points.</param>
    ''' <param name="SavLst">Optional List of points to keep, in the case of either the first or last of this list are found.</param>
    ''' <returns>The newly copied and shortened list of outer column points.</returns>
    <Runtime.CompilerServices.Extension> Public Function RemoveInline(ByVal PntLst As List(Of Point3d),
                                                         Optional ByVal SavLst As List(Of Point3d) = Nothing) As List(Of Point3d)
        RemoveInline = New List(Of Point3d)
        For P As Integer = 0 To PntLst.Count - 1
            ' The first and last points are always kept, and so are interior points found in
            ' SavLst.
            If P = 0 Or P = PntLst.Count - 1 Then
                RemoveInline.Add(PntLst.Item(P))
            Else
                If SavLst IsNot Nothing AndAlso SavLst.Contains(PntLst.Item(P)) Then
                    RemoveInline.Add(PntLst.Item(P))
                Else
                    '----------------------------------------------------------------------------------Get the azimuths
                    Dim AziVal As Double = SupGenMath.Azimuth(PntLst.Item(P), PntLst.Item(P - 1))
                    Dim AziNxT As Double = SupGenMath.Azimuth(PntLst.Item(P), PntLst.Item(P + 1))

                    ' An interior point is dropped when the back azimuth plus 180 equals the
                    ' forward azimuth, meaning the path runs straight through it. Each test uses
                    ' the original neighbours, not the points already kept.
                    If Not SupGenDouble.FuzzEqual(SupGenMath.AzimuthNormal(SupGenDouble.Add(AziVal, 180)), AziNxT, 0.00000001) Then
                        RemoveInline.Add(PntLst.Item(P))
                    End If
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Removes the Points from the Path that ARE inside the specified Extents3d.
    ''' </summary>
    ''' <param name="PntLst">Path to be stripped.</param>
    ''' <param name="UseExt">Extents3d defining the Removed Points.</param>
    ''' <returns>Stripped Path.</returns>
    <Runtime.CompilerServices.Extension> Public Function RemoveInside(ByVal PntLst As List(Of Point3d),
                                                         ByVal UseExt As Extents3d) As List(Of Point3d)
        RemoveInside = New List(Of Point3d)
        For Each BasPnt As Point3d In PntLst
            '---------------------------------------------------If the point is inside the extents then dont include
            If BasPnt.X > UseExt.MinPoint.X AndAlso BasPnt.X < UseExt.MaxPoint.X AndAlso BasPnt.Y > UseExt.MinPoint.Y AndAlso BasPnt.Y < UseExt.MaxPoint.Y Then Continue For
            RemoveInside.Add(BasPnt)
        Next
    End Function

    ''' <summary>
    ''' Removes <see cref="Point3d"/>(s) from The Point set of <see cref="Point3d"/>s
    ''' that are inside the bounds of the specified set of outside <see cref="Point3d"/>s.
    ''' </summary>
    ''' <param name="PntLst">The list of <see cref="Point3d"/>s to remove.</param>
    ''' <param name="BndLst">The list of <see cref="Point3d"/>s which defines the bounds.</param>
    ''' <returns>A new List of <see cref="Point3d"/>s.</returns>
    <Runtime.CompilerServices.Extension> Public Function RemoveInside(ByVal PntLst As List(Of Point3d),
                                                                      ByVal BndLst As List(Of Point3d)) As List(Of Point3d)
        RemoveInside = New List(Of Point3d)
        Dim BndExt As Extents3d = BndLst.Extents
        '------------------------------------------------------Make sure the outer bounds are closed ended Polygon
        Dim UseLst As List(Of Point3d) = Closed(BndLst, True)
        ' The bounding box test rejects most points before the slower Encloses test. Points on a
        ' vertex of BndLst fail Encloses and are kept, so the hull's bounding points survive.
        For Each BasPnt As Point3d In PntLst
            '---------------------------------------------If the point is inside the extents then check if you should
            If BasPnt.X >= BndExt.MinPoint.X Then
                If BasPnt.X <= BndExt.MaxPoint.X Then
                    If BasPnt.Y >= BndExt.MinPoint.Y Then
                        If BasPnt.Y <= BndExt.MaxPoint.Y Then
                            '------------------------------------------------------------Dont include this point remove
                            If Encloses(UseLst, BasPnt) Then Continue For
                            RemoveInside.Add(BasPnt)
                            Continue For
                        End If
                    End If
                End If
            End If
            '----------------------------------------------This point is outside so keep
            RemoveInside.Add(BasPnt)
        Next
    End Function

    ''' <summary>
    ''' Reversing the direction of a list of points.
    ''' </summary>
    ''' <param name="PrcPts">Original list.</param>
    ''' <returns>Reversed list.</returns>
    <Runtime.CompilerServices.Extension> Public Function Reversed(ByVal PrcPts As List(Of Point3d)) As List(Of Point3d)
        Reversed = New List(Of Point3d)(PrcPts.ToArray)
        Reversed.Reverse()
    End Function

    ''' <summary>
    ''' Rotates a list of points from a base point in a given direction.
    ''' </summary>
    ''' <param name="PrcPts">Original list.</param>
    ''' <param name="BasPnt">Base point of rotation.</param>
    ''' <param name="RotAng">Rotation angle.</param>
    ''' <returns>Rotated list.</returns>
    <Runtime.CompilerServices.Extension> Public Function Rotated(ByVal PrcPts As List(Of Point3d),
                                                     ByVal BasPnt As Point3d,
                                                     ByVal RotAng As Double) As List(Of Point3d)
        Rotated = New List(Of Point3d)
        For Each ChkPnt As Point3d In PrcPts
            ' The point keeps its own Z; only its horizontal position turns about BasPnt.
            Dim ChkAng As Double = SupGenMath.Azimuth(BasPnt, ChkPnt)
            Dim NewPnt As Point3d = SupGenMath.PntPolar(BasPnt, (ChkAng + RotAng), DistanceTo(BasPnt, ChkPnt, False), ChkPnt.Z)
            Rotated.Add(NewPnt)
        Next
    End Function

    ''' <summary>
    ''' Round the values while converting the given list to a new list.
    ''' </summary>
    ''' <param name="PrcPts">The original list.</param>
    ''' <param name="NumDec">The decimal count which to round the values to.</param>
    ''' <returns>A List(Of Point3d)</returns>
    <Runtime.CompilerServices.Extension> Public Function Rounded(ByVal PrcPts As List(Of Point3d),
                                                                 Optional ByVal NumDec As Integer = 2) As List(Of Point3d)
        Rounded = New List(Of Point3d)
        For Each BasPnt As Point3d In PrcPts
            ' The same even-digit rounding as the single-point Rounded.
            Rounded.Add(New Point3d(Math.Round(BasPnt.X, NumDec), Math.Round(BasPnt.Y, NumDec), Math.Round(BasPnt.Z, NumDec)))
        Next
    End Function

    ''' <summary>
    ''' Save the current boundary points to a text file to recall later.
    ''' </summary>
    ''' <param name="PntLst">List to save.</param>
    ''' <param name="FilNam">Name of the file to write the <see cref="List(Of Point3d)"/> to.</param>
    <Runtime.CompilerServices.Extension> Public Sub [Save](ByRef PntLst As List(Of Point3d),
                                                           ByVal FilNam As String)

        '------------------------------------------------------------Then open a new file to contain all the points
        Using FilOut As New StreamWriter(FilNam, False, Encoding.ASCII)
            ' The file is overwritten, not appended to, and written as ASCII.
            For Each ChkPnt As Point3d In PntLst
                ' The numbers are formatted with the current culture. The comma between fields
                ' only reads back cleanly where the decimal mark is a period.
                FilOut.WriteLine("{0},{1},{2}", ChkPnt.X, ChkPnt.Y, ChkPnt.Z)
            Next
            FilOut.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Set the Scale of all the <see cref="Point3d"/>(s) in the given <see cref="List(Of Point3d)"/>. 
    ''' </summary>
    ''' <param name="PrcPts">The list of <see cref="Point3d"/>(s) to re-scale.</param>
    ''' <param name="SclFac">The new scale.</param>
    ''' <returns>The new <see cref="List(Of Point3d)"/>.</returns>
    <Runtime.CompilerServices.Extension> Public Function Scaled(ByVal PrcPts As List(Of Point3d),
                                                   ByVal SclFac As Double) As List(Of Point3d)

        Scaled = New List(Of Point3d)
        For Each OrgPnt As Point3d In PrcPts
            Scaled.Add(OrgPnt.ScaleBy(SclFac, Nothing))
        Next
    End Function

    ''' <summary>
    ''' Set all <see cref="Point3d.Z"/>(s) to the same value.
    ''' </summary>
    ''' <param name="ChkPts">The working list of points to change the elevations of.</param>
    ''' <param name="SetVal">The new elevation for each of the <see cref="Point3d"/>(s).</param>
    <Runtime.CompilerServices.Extension> Public Sub SetElevation(ByRef ChkPts As List(Of Point3d),
                                                                 ByVal SetVal As Double)

        ' The caller's reference is replaced by a new list; other references keep the old Z
        ' values.
        Dim TmpLst As New List(Of Point3d)(ChkPts.Count) : Dim WrkPnt As Point3d
        For Each ChkPnt As Point3d In ChkPts
            WrkPnt = New Point3d(ChkPnt.X, ChkPnt.Y, SetVal)
            TmpLst.Add(WrkPnt)
        Next
        ChkPts = TmpLst

    End Sub

    ''' <summary>
    ''' Sort the <see cref="Point3d"/>(s) in the list by their distance
    ''' to the given origin point.
    ''' </summary>
    ''' <param name="OrgPts">Reference List of points.</param>
    ''' <param name="NeaOrg">The origin point to measure the distances from.</param>
    <Runtime.CompilerServices.Extension> Public Sub SortByDist(ByRef OrgPts As List(Of Point3d),
                                                ByVal NeaOrg As Point3d)
        '────────────────────────────────────────────────────Get the list by finding the closest point to the origin
        Dim SrtLst As New List(Of Point3d)
        ' Selection by nearest distance, so the work grows with the square of the count. The
        ' caller's list is emptied during the loop and then replaced.
        While OrgPts.Count > 0
            Dim NeaPnt As Point3d = New Point3d
            Dim MinDis As Double = Double.MaxValue
            For Each BndPnt As Point3d In OrgPts
                Dim PntDis As Double = DistanceTo(NeaOrg, BndPnt, False)
                If PntDis < MinDis Then
                    NeaPnt = BndPnt
                    MinDis = PntDis
                End If
            Next
            SrtLst.Add(NeaPnt)
            ' Remove takes the first equal point. Exact duplicates end up next to each other in
            ' the sorted list.
            OrgPts.Remove(NeaPnt)
        End While
        OrgPts = SrtLst

    End Sub

    ''' <summary>
    ''' Find whether a <see cref="List(Of Point3d)"/> starts with a given <see cref="Point3d"/>.
    ''' </summary>
    ''' <param name="PntLst"><see cref="List(Of Point3d)"/> to confirm starts with <paramref name="ChkPnt"/>.</param>
    ''' <param name="ChkPnt"><see cref="Point3d"/> to check if the start of the <see cref="List(Of Point3d)"/>.</param>
    ''' <returns>Boolean : Whether the <paramref name="PntLst"/> starts with <paramref name="ChkPnt"/>.</returns>
    <Runtime.CompilerServices.Extension> Public Function StartsWith(ByVal PntLst As List(Of Point3d),
                                                                    ByVal ChkPnt As Point3d) As Boolean
        If PntLst.Count > 0 Then
            Return PntLst.Item(0).Equals(ChkPnt)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Convert a List(Of Point3d) into a List(Of Point2d)
    ''' </summary>
    ''' <param name="ChkLst">The List(Of Point3d) to convert.</param>
    ''' <returns>This List(Of Point2d).</returns>
    <Runtime.CompilerServices.Extension> Public Function To2D(ByVal ChkLst As List(Of Point3d)) As List(Of Point2d)
        To2D = New List(Of Point2d)
        For Each ChkPnt As Point3d In ChkLst
            To2D.Add(New Point2d(ChkPnt.X, ChkPnt.Y))
        Next
    End Function

    ''' <summary>
    ''' Convert a List(Of Point3d) into a 2d(if <see cref="List(Of Point3d)"/> is one <see cref="Point3d.Z"/>)
    ''' <see cref="Polyline"/> or a 3d<see cref="Polyline3d"/> if not <seealso cref="IsFlat(List(Of Point3d))"/>.
    ''' </summary>
    ''' <param name="PntLst">This List(Of Point3d).</param>
    ''' <returns>The newly generated <see cref="Entity"/>.</returns>
    <Runtime.CompilerServices.Extension> Public Function ToPolyline(ByVal PntLst As List(Of Point3d)) As Entity
        Dim ClsPly As Boolean = False
        ' RemoveAt works on the caller's list, so a closed list passed in comes back one point
        ' shorter. The closure becomes the Closed flag instead.
        If PntLst.Item(PntLst.Count - 1).Equals(PntLst.Item(0)) Then
            PntLst.RemoveAt(PntLst.Count - 1)
            ClsPly = True
        End If
        ' A flat list becomes a lightweight Polyline carrying the Z as Elevation. Any change in Z
        ' needs a Polyline3d.
        If SupExtPoint3d.IsFlat(PntLst) Then
            Dim NewPly As New Polyline(PntLst.Count)
            NewPly.SetDatabaseDefaults()
            For I = 0 To PntLst.Count - 1
                NewPly.AddVertexAt(I, To2D(PntLst.Item(I)), 0, 0, 0)
            Next
            ' The vertices are 2D, so the one shared Z from IsFlat is set as the polyline's
            ' Elevation.
            NewPly.Elevation = PntLst(0).Z
            NewPly.Closed = ClsPly
            Return NewPly
        Else
            ' The entity is not added to any database. The caller must append it or dispose of it.
            Dim NewPly As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PntLst), ClsPly)
            NewPly.SetDatabaseDefaults()
            Return NewPly
        End If
    End Function

    ''' <summary>
    ''' Eliminates <see cref="Point3d"/>(s) from a list of points if the angle to the next point
    ''' is within the specified <paramref name="DefAng"/>, a minimum distance is reached between the points
    ''' and a maximum distance exceeded between two that were within the angle.
    ''' </summary>
    ''' <param name="PntLst">Original list of points.</param>
    ''' <param name="DefAng">The difference in subsequent angles between points in a polyline to renmove.</param>
    ''' <param name="MinDis">The minimum distance between points to remove.</param>
    ''' <param name="MaxDis">The maximum distance between points to keep inbetween the angles.</param>
    <Runtime.CompilerServices.Extension> Public Sub Weed(ByRef PntLst As List(Of Point3d),
                                                         ByVal DefAng As Double,
                                                         ByVal MinDis As Double,
                                                         ByVal MaxDis As Double)
        Dim NexAng As Double = 0
        Dim NexDis As Double = 0
        Dim PrvAng As Double = 0
        Dim CutPnt As New List(Of Point3d)
        ' The first point is always kept; an empty list throws here.
        CutPnt.Add(PntLst.Item(0))
        For P As Long = 1 To PntLst.Count - 1
            ' Angle and distance are measured from the last kept point, not from the previous
            ' input point.
            NexAng = SupGenMath.Azimuth(CutPnt(CutPnt.Count - 1), PntLst.Item(CInt(P)))
            NexDis = DistanceTo(CutPnt(CutPnt.Count - 1), PntLst.Item(CInt(P)), False)
            ' PrvAng starts at 0, so the first segment is compared with azimuth 0. A point is kept
            ' when the change reaches DefAng and the point is at least MinDis away, or when the
            ' change is smaller but the point is at least MaxDis away.
            If Math.Abs(NexAng - PrvAng) >= DefAng Then
                If NexDis >= MinDis Then
                    CutPnt.Add(PntLst.Item(CInt(P)))
                    PrvAng = NexAng
                    Continue For
                End If
            Else
                If NexDis >= MaxDis Then
                    CutPnt.Add(PntLst.Item(CInt(P)))
                    PrvAng = NexAng
                    Continue For
                End If
            End If
        Next
        ' The last input point is always appended unless it is already the last kept point.
        If Not SupGenMath.PntEqual(CutPnt.Item(CutPnt.Count - 1), PntLst.Item(PntLst.Count - 1), True, 0.00000001) Then
            CutPnt.Add(PntLst.Item(PntLst.Count - 1))
        End If
        ' The caller's list is replaced only when at least one point was removed.
        If CutPnt.Count < PntLst.Count Then PntLst = CutPnt
    End Sub

#Region " Data Transfer "

    ''' <summary>
    ''' Convert a double array of X,Y and Z values to a Point3d object.
    ''' </summary>
    ''' <param name="DblArr">An array with a length of three with X at 0, Y at 1 and Z at 2.</param>
    ''' <returns>Point3d object of the XYZ</returns>
    Public Function Array2Point(ByVal DblArr() As Double) As Point3d
        ' The array needs at least three items; extra items are ignored.
        Return New Point3d(DblArr(0), DblArr(1), DblArr(2))
    End Function

    ''' <summary>
    ''' Convert a Point3d into a Double(0-2) Array of X(0), Y(1), Z(2)
    ''' </summary>
    ''' <param name="UsePnt">The point to convert.</param>
    ''' <returns>An array of size three with the XYZ values.</returns>
    Public Function Point2Array(ByVal UsePnt As Point3d) As Double()
        Return {UsePnt.X, UsePnt.Y, UsePnt.Z}
    End Function


#End Region

#Region " Sorting "

    ''' <summary>
    ''' Compare the X values then the Y value of two <see cref="Point3d"/>.
    ''' </summary>
    ''' <param name="PntOne">The First Point3d to compare.</param>
    ''' <param name="PntTwo">The second Point3d to compare</param>
    ''' <returns>-1 if the first Point is First, 0 if they are equal and 1 if the Point3d is later.</returns>
    Public Function Point3dByXY(ByVal PntOne As Point3d,
                            ByVal PntTwo As Point3d) As Integer
        ' Exact comparison with Z ignored, so points differing only in Z compare as 0.
        If PntOne.X = PntTwo.X AndAlso PntOne.Y = PntTwo.Y Then
            Return 0
        ElseIf PntOne.X < PntTwo.X Then
            Return -1
        ElseIf PntOne.X = PntTwo.X AndAlso PntOne.Y < PntTwo.Y Then
            Return -1
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Compare the Y values then the X value of two <see cref="Point3d"/>.
    ''' </summary>
    ''' <param name="PntOne">The First Point3d to compare.</param>
    ''' <param name="PntTwo">The second Point3d to compare</param>
    ''' <returns>-1 if the first Point is First, 0 if they are equal and 1 if the Point3d is later.</returns>
    Public Function Point3dByYX(ByVal PntOne As Point3d,
                            ByVal PntTwo As Point3d) As Integer
        ' Exact comparison with Z ignored; Y is compared first, then X.
        If PntOne.Y = PntTwo.Y AndAlso PntOne.X = PntTwo.X Then
            Return 0
        ElseIf PntOne.Y < PntTwo.Y Then
            Return -1
        ElseIf PntOne.Y = PntTwo.Y AndAlso PntOne.X < PntTwo.X Then
            Return -1
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Compare the <see cref="Point3d.Z"/> values of two <see cref="Point3d"/>(s).
    ''' </summary>
    ''' <param name="PntOne">The First <see cref="Point3d"/> to compare.</param>
    ''' <param name="PntTwo">The second <see cref="Point3d"/> to compare</param>
    ''' <returns><c>-1</c> if the first <see cref="Point3d"/> is First, <c>0</c> if they are equal and <c>1</c> if the <see cref="Point3d"/> is later.</returns>
    Public Function Point3dByZ(ByVal PntOne As Point3d,
                               ByVal PntTwo As Point3d) As Integer
        ' Exact comparison of Z alone.
        If PntOne.Z = PntTwo.Z Then
            Return 0
        ElseIf PntOne.Z < PntTwo.Z Then
            Return -1
        Else
            Return 1
        End If
    End Function
#End Region

#Region " Finding "
    ''' <summary>
    ''' Returns the index of a found point in a <see cref="Point3d"/> array, if there is.
    ''' </summary>
    ''' <param name="ChkPnt">The point to find.</param>
    ''' <param name="ChkPts">The point array to search.</param>
    ''' <param name="PreSrt">True for Binary search, false for extensive search.</param>
    ''' <param name="ConElv">Whether to consider the elevation when comparing.</param>
    ''' <param name="BegPos">The beginning position.</param>
    ''' <param name="EndPos">The ending position.</param>
    ''' <returns>The Long index, or -1 if not found.</returns>
    Public Function PntArrIndex(ByVal ChkPnt As Point3d,
                                  ByVal ChkPts() As Point3d,
                                  ByVal PreSrt As Boolean,
                                  ByVal ConElv As Boolean,
                                  Optional ByVal BegPos As Long = -1,
                                  Optional ByVal EndPos As Long = -1) As Long

        Dim FndPnt As Long = -1
        Dim MidPnt As Long
        Dim FstPos As Long = LBound(ChkPts)
        Dim LstPos As Long = UBound(ChkPts)
        If BegPos > -1 Then FstPos = BegPos
        If EndPos > -1 Then LstPos = EndPos
        If PreSrt Then
            ' Visual Basic converts True to -1 and False to 0. OrdDir is therefore 0 when the
            ' slice runs in rising X and -1 when it runs in falling X. Xor with -1 flips the
            ' comparison below, so one search serves both sort directions.
            Dim OrdDir As Long = CLng(ChkPts(CInt(FstPos)).X > ChkPts(CInt(LstPos)).X)
            FndPnt = -1
            Do
                ' This binary search only holds if ChkPts is sorted by X, rising or falling,
                ' between FstPos and LstPos. It narrows on X alone and matches X within 1e-8.
                MidPnt = (FstPos + LstPos) \ 2
                ' A match on X alone is not enough, because several points can share an X. The
                ' window left at this moment is handed to the linear search to compare the full
                ' point.
                If Math.Abs(ChkPts(CInt(MidPnt)).X - ChkPnt.X) < 0.00000001 Then
                    '--------------------------------------------------------------------------Find which ever way
                    FndPnt = PntArrIndex(ChkPnt, ChkPts, False, ConElv, FstPos, LstPos)
                    Exit Do
                Else
                    ' With rising X, a mid X below the target gives -1 Xor 0 = -1, which is true,
                    ' so the search moves right. With falling X, the same case gives -1 Xor -1 =
                    ' 0, so it moves left instead.
                    If CLng(ChkPts(CInt(MidPnt)).X < ChkPnt.X) Xor OrdDir Then
                        FstPos = MidPnt + 1
                    Else
                        LstPos = MidPnt - 1
                    End If
                End If
            Loop While FstPos <= LstPos
        Else
            ' Linear search over the window. It returns the first index whose point matches within
            ' 1e-8 and stops there.
            For P As Long = FstPos To LstPos
                If SupGenMath.PntEqual(ChkPts(CInt(P)), ChkPnt, ConElv, 0.00000001) Then
                    FndPnt = P
                    Exit For
                End If
            Next
        End If
        Return FndPnt

    End Function
#End Region


    ''' <summary>
    ''' Determine whether both points lie on one segment of the given path.
    ''' </summary>
    ''' <param name="PthPts">The path to cross reference.</param>
    ''' <param name="SecBeg">The beginning point of the second path.</param>
    ''' <param name="SecEnd">The second end point of the first path.</param>
    ''' <returns>Boolean</returns>
    <Runtime.CompilerServices.Extension> Public Function PntCoincident(ByVal PthPts As List(Of Point3d),
                                                           ByVal SecBeg As Point3d,
                                                           ByVal SecEnd As Point3d,
                         Optional ByVal AngFuz As Double = 0.01) As Boolean
        PntCoincident = False
        For P As Integer = 0 To PthPts.Count - 2
            ' Both points must lie on the same segment. One on each of two segments gives False.
            If SupGenMath.PntIsOnLine(PthPts(P), PthPts(P + 1), SecBeg, AngFuz) AndAlso SupGenMath.PntIsOnLine(PthPts(P), PthPts(P + 1), SecEnd, AngFuz) Then
                PntCoincident = True
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Gets the <see cref="Point3d.Z"/> component of given <see cref="Point3d"/>
    ''' by the parameters of another line.
    ''' </summary>
    ''' <param name="BegPnt">Line begin <see cref="Point3d"/></param>
    ''' <param name="EndPnt">Line end <see cref="Point3d"/></param>
    ''' <param name="ChkPnt">Point2d to get the height of</param>
    ''' <returns>The elevation of the given point on the given line.</returns>
    Public Function PntElevOnLine(ByVal BegPnt As Point3d,
                                  ByVal EndPnt As Point3d,
                                  ByVal ChkPnt As Point3d) As Double
        ' The same rule as SetElevOnGrade. BegPnt and EndPnt must differ in X or Y, or the
        ' division gives NaN or infinity.
        Dim PntDis As Double = DistanceTo(BegPnt, ChkPnt, False)
        Dim TotDis As Double = DistanceTo(BegPnt, EndPnt, False)
        Return BegPnt.Z + (PntDis / TotDis * (EndPnt.Z - BegPnt.Z))
    End Function

    ''' <summary>
    ''' Get all the intersections with a with a <see cref="List(Of Point3d)"/> and the given Line2d.
    ''' </summary>
    ''' <param name="BndPts">Boundary to check the intersection points of.</param>
    ''' <param name="BegPnt">Line2d begin point.</param>
    ''' <param name="EndPnt">Line end point.</param>
    ''' <param name="ValInt">Valid Intersected return results.</param>
    ''' <returns>All points found intersecting the Line2d and the Boundary.</returns>
    <Runtime.CompilerServices.Extension> Public Function PntIntersects(ByVal BndPts As List(Of Point3d),
                                                            ByVal BegPnt As Point3d,
                                                            ByVal EndPnt As Point3d,
                                            Optional ByVal ValInt As List(Of Integer) = Nothing) As List(Of Point3d)
        PntIntersects = New List(Of Point3d)
        ' By default only return code 1 of PntIntDirDir is accepted.
        If ValInt Is Nothing Then ValInt = New List(Of Integer)({1})
        For P As Integer = 0 To BndPts.Count - 2
            Dim Pt1 As Point3d = BndPts(P + 0)
            Dim Pt2 As Point3d = BndPts(P + 1)
            Dim FndPnt As New Point3d
            Dim RetInt As Integer = SupGenMath.PntIntDirDir(BegPnt, EndPnt, Pt1, Pt2, FndPnt)
            If ValInt.Contains(RetInt) Then
                Dim ChkDis As Double = SupGenMath.Distance(BegPnt, FndPnt, False)
                Dim TotDis As Double = SupGenMath.Distance(BegPnt, EndPnt, False)
                ' Z comes from the BegPnt to EndPnt line, not from the boundary. With Z 100 to 110
                ' over 50 and a crossing 20 along, Z is 104.
                Dim UseElv As Double = BegPnt.Z + (ChkDis / TotDis * (EndPnt.Z - BegPnt.Z))
                PntIntersects.Add(New Point3d(FndPnt.X, FndPnt.Y, UseElv))
            End If
        Next
    End Function

    ''' <summary>
    ''' Parse a String into <see cref="Point3d"/>s seperated by tabs: \t, return characters: \r\n, or spaces: " " in that order.
    ''' </summary>
    ''' <param name="ChkStr">The string to parse into points.</param>
    ''' <param name="FldOrd">The field order.</param>
    ''' <returns>Points from the discovered or not Field Order Seperation Method.</returns>
    <Runtime.CompilerServices.Extension> Public Function PntParseStr(ByVal ChkStr As String,
                                                                     Optional ByVal FldOrd As String = "X,Y,Z") As List(Of Point3d)
        '---------------------------------------------------------------------------Initialize the returned values
        PntParseStr = New List(Of Point3d)
        Dim CurSep As String = ""
        ' The separator is the first of tab, CRLF or space found in the string, in that order. A
        ' string with tabs and line breaks is split only at tabs. A string with none of them
        ' returns an empty list, even "1,2,3".
        For Each BasSep As String In New List(Of String)({vbTab, vbCrLf, " "})
            If ChkStr.Contains(BasSep) Then
                CurSep = BasSep
                Exit For
            End If
        Next
        If SupExtStrings.IsValid(CurSep) Then
            '------------------------------------Take the white space characters off if they are in succession
            While ChkStr.Contains(CurSep & CurSep)
                ChkStr = ChkStr.Replace(CurSep & CurSep, CurSep)
            End While
            ' CChar keeps only the first character of the separator. With CRLF the split is at the
            ' carriage return alone.
            Dim CooLst As New List(Of String)(ChkStr.Split(CChar(CurSep)))
            For Each BasTyp As String In CooLst
                ' Entries without a comma are skipped.
                If BasTyp.Contains(",") Then
                    Dim PrcPnt As New List(Of String)(BasTyp.Split(","c))
                    ' Only the "X,Y,Z" order is handled. Any other FldOrd gives an empty list.
                    Select Case FldOrd
                        Case "X,Y,Z"
                            Dim PrcX As Double = SupExtStrings.ToDouble(SupExtStrings.StripAlpha(PrcPnt(0), True))
                            Dim PrcY As Double = SupExtStrings.ToDouble(SupExtStrings.StripAlpha(PrcPnt(1), True))
                            Dim PrcZ As Double
                            ' Z stays 0 when an entry has only two fields.
                            If PrcPnt.Count > 2 Then PrcZ = SupExtStrings.ToDouble(SupExtStrings.StripAlpha(PrcPnt(2), True))
                            PntParseStr.Add(New Point3d(PrcX, PrcY, PrcZ))
                    End Select
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' A pseudo angle from the first coordinate pair to the second, used for sorting the hull points.
    ''' </summary>
    Private Function HullAngle(ByVal X1 As Integer,
                               ByVal Y1 As Integer,
                               ByVal X2 As Integer,
                               ByVal Y2 As Integer) As Double
        ' Pseudo-angle with no trigonometry. It rises in the same order as the true angle,
        ' counter-clockwise from east, over the range 0 to under 360. Worked values: (1,0) gives
        ' 0, (1,1) gives 45, (-1,0) gives 180, (0,-1) gives 270, (1,-1) gives 315. Only the order
        ' matters, not the exact degrees.
        Dim DifX As Double = X2 - X1
        Dim AbsX As Double = Math.Abs(DifX)
        Dim DifY As Double = Y2 - Y1
        Dim AbsY As Double = Math.Abs(DifY)
        Dim AngVal As Double = 0
        ' Coincident points return 40 * 90 = 3600, the same starting value HullGraham uses for
        ' SmaAng. A candidate at the same spot can never beat a real direction.
        If AbsX + AbsY = 0 Then
            AngVal = 40
        Else
            AngVal = DifY / (AbsX + AbsY)
        End If
        ' The raw value DifY / (|DifX| + |DifY|) lies in -1..1. Reflecting it for the left
        ' half-plane (2 - v) and shifting it for the lower right (4 + v) spreads it over 0..4
        ' without gaps.
        If DifX < 0 Then
            AngVal = 2 - AngVal
        ElseIf DifY < 0 Then
            AngVal = 4 + AngVal
        End If
        Return AngVal * 90
    End Function

End Module

' Extension helpers for Teigha Point3d values and List(Of Point3d) collections: distances, compass
' and polar offsets, grade and elevation interpolation, polygon area, centroid and containment
' tests, convex hulls, list cleanup, and conversion to Polyline, Polyline3d and DBPoint entities.
' Most measures work in plan, taking distance from X and Y only, and elevation is then
' interpolated along that planar distance. Most functions return new points or lists. The ByRef
' Subs replace the caller's variable, while InsertOnline, GradeAll and Ordered change the passed
' list in place. The module keeps no state of its own; azimuths, polar points and segment
' intersections come from SupGenMath and SupGenDouble, and only Draw adds objects to a drawing,
' through the database's top transaction.
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports System.IO
Imports System.Text
Imports System.Reflection

Partial Public Module SupExtPoint3d

    ''' <summary>
    ''' Selects how Centroid reduces a point list to one point; Centroid ignores it for lists of one
    ''' or two points.
    ''' </summary>
    Public Enum CentroidMethod As Short
        Average = 0
        Median = 1
        Standard = 2
        HalfExtents = 3
        AlwaysInside = 4
    End Enum
    ''' <summary>
    ''' Selects how SetElevByGrade reads its grade value: an angle in degrees, a percent, a
    ''' run-per-rise ratio, or a plain elevation difference. Numbering starts at 1, so a zero value
    ''' matches no case and leaves the reference elevation unchanged.
    ''' </summary>
    Public Enum GradeMethod As Short
        Degree = 1
        Percent = 2
        Ratio = 3
        Vertical = 4
    End Enum
    ''' <summary>
    ''' Return values of WhichSide. Left and Right come from the sign of a cross product; OnLine and
    ''' Beyond are returned only when that product is exactly zero.
    ''' </summary>
    Public Enum ePosition As Integer
        Left = -1
        OnLine = 0
        Right = 1
        Beyond = 2
    End Enum

    ''' <summary>
    ''' Straight-line distance. With Use3D False the Z difference is ignored, which gives the plan
    ''' distance most of this module relies on. Example: (0,0,0) to (3,4,12) is 5 in plan and 13
    ''' with Use3D True.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function DistanceTo(ByVal PriPnt As Point3d, ByVal SecPnt As Point3d, ByVal Use3D As Boolean) As Double
        'http://www.autodesk.com/techpubs/autocad/acad2000/dxf/point.htm
        'PURPOSE: Find the distance between two points

        Dim dt3 As Double = 0
        Dim dx As Double = SecPnt.X - PriPnt.X
        Dim dy As Double = SecPnt.Y - PriPnt.Y

        If Use3D = False Then
            'Distance:
            dt3 = Math.Sqrt(dy * dy + dx * dx)
        Else
            Dim dz As Double = SecPnt.Z - PriPnt.Z
            'Distance:
            dt3 = Math.Sqrt(dy * dy + dx * dx + dz * dz)
        End If
        Return dt3
    End Function
    ''' <summary>
    ''' Returns the plan distance from BegPnt at which the segment reaches elevation DesElv, in
    ''' either slope direction. It gives 0 when the segment is level or when DesElv is not strictly
    ''' between the end elevations, so a target equal to an end elevation also gives 0.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function DistOnLine(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal DesElv As Double) As Double
        Dim RptVal As Double = 0
        Dim TotDis As Double
        TotDis = DistanceTo(BegPnt, EndPnt, False)
        If EndPnt.Z > BegPnt.Z Then
            If DesElv > BegPnt.Z AndAlso DesElv < EndPnt.Z Then
                ' Rising segment: the fraction of the climb completed is scaled onto the plan
                ' length. Example: BegPnt.Z 0, EndPnt.Z 10, plan length 100 and DesElv 2.5 give
                ' 25.
                RptVal = TotDis * ((DesElv - BegPnt.Z) / (EndPnt.Z - BegPnt.Z))
            End If
        ElseIf BegPnt.Z > EndPnt.Z Then
            If DesElv > EndPnt.Z AndAlso DesElv < BegPnt.Z Then
                ' Falling segment: the fraction is measured up from the lower end, so it is
                ' subtracted from the full length to keep the result measured from BegPnt.
                ' Example: BegPnt.Z 10, EndPnt.Z 0, length 100 and DesElv 7.5 give 100 - 75 = 25.
                RptVal = TotDis - TotDis * ((DesElv - EndPnt.Z) / (BegPnt.Z - EndPnt.Z))
            End If
        End If
        Return RptVal
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Flattened(ByVal OrgPnt As Point3d, Optional ByVal NewElv As Double = 0) As Point3d
        Return New Point3d(OrgPnt.X, OrgPnt.Y, NewElv)
    End Function
    ''' <summary>
    ''' Tolerant equality delegated to SupGenMath.PntEqual with a 1E-08 tolerance, so values that
    ''' differ only by rounding noise still match.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function FuzzEquals(ByVal PriPnt As Point3d, ByVal SecPnt As Point3d) As Boolean
        Return SupGenMath.PntEqual(PriPnt, SecPnt, True, 0.00000001)
    End Function
    ''' <summary>
    ''' Midpoint found by walking half the plan distance from PriPnt toward SecPnt with
    ''' SupGenMath.PntOnLine; how Z is set is left to that call.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function HalfWayTo(ByVal PriPnt As Point3d, ByVal SecPnt As Point3d) As Point3d
        Return SupGenMath.PntOnLine(PriPnt, SecPnt, DistanceTo(PriPnt, SecPnt, False) * 0.5)
    End Function
    ''' <summary>
    ''' NaN coordinates also fail, because every comparison with NaN is False and the inner test is
    ''' never reached.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsValid(ByVal WrkPnt As Point3d) As Boolean
        Dim RptVal As Boolean = False
        If Math.Abs(WrkPnt.X) < 10 ^ 20 AndAlso Math.Abs(WrkPnt.Y) < 10 ^ 20 AndAlso Math.Abs(WrkPnt.Z) < 10 ^ 20 Then
            ' The origin counts as invalid, as does any axis of magnitude 1E+20 or more.
            RptVal = Not (WrkPnt.X = 0 AndAlso WrkPnt.Y = 0 AndAlso WrkPnt.Z = 0)
        End If
        Return RptVal
    End Function
    ''' <summary>
    ''' Treats the point as a vector from the origin, rescales it to length 1 and replaces the
    ''' caller's variable. Example: (3,4,0) has length 5 and becomes (0.6,0.8,0). The origin divides
    ''' 0 by 0, which yields NaN in every coordinate rather than an exception.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub Normalize(ByRef ChkPnt As Point3d)
        Dim Hypotenuse As Double = ((ChkPnt.X ^ 2 + ChkPnt.Y ^ 2 + ChkPnt.Z ^ 2) ^ 0.5)
        Dim X, Y, Z As Double
        X = ChkPnt.X / Hypotenuse
        Y = ChkPnt.Y / Hypotenuse
        Z = ChkPnt.Z / Hypotenuse
        ChkPnt = New Point3d(X, Y, Z)
    End Sub
    ''' <summary>
    ''' Shifts X and Y by the same random amount in [0, UseFac*10), so with the default each axis
    ''' moves by less than 0.001; Z is kept. The wall-clock second picks the direction: after second
    ''' 30 the point moves +X and -Y, otherwise -X and +Y.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Nudged(ByVal OrgPnt As Point3d, Optional ByVal UseFac As Double = 0.0001) As Point3d
        Dim RndAmt As Double = New Random().NextDouble * UseFac * 10
        If Now.Second > 30 Then
            Return New Point3d(SupGenDouble.Add(OrgPnt.X, RndAmt), SupGenDouble.Subtract(OrgPnt.Y, RndAmt), OrgPnt.Z)
        Else
            Return New Point3d(SupGenDouble.Subtract(OrgPnt.X, RndAmt), SupGenDouble.Add(OrgPnt.Y, RndAmt), OrgPnt.Z)
        End If
    End Function
    ''' <summary>
    ''' DisPer is a fraction of the plan distance, not a percent. Example: from (0,0) to (8,0), 0.25
    ''' walks 2 units.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function PartWayTo(ByVal PriPnt As Point3d, ByVal SecPnt As Point3d, ByVal DisPer As Double) As Point3d
        Return SupGenMath.PntOnLine(PriPnt, SecPnt, SupGenMath.Distance(PriPnt, SecPnt, False) * (DisPer))
    End Function
    ''' <summary>
    ''' Station-and-offset point: walks UseDis along the PriPnt-to-SecPnt azimuth, then OfsDis at
    ''' that azimuth plus 270 degrees, the opposite perpendicular from PointRight's plus 90. Z is
    ''' the grade interpolated at UseDis, not the Z left by the polar walks.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function PointLeft(ByVal PriPnt As Point3d, ByVal SecPnt As Point3d, ByVal UseDis As Double, ByVal OfsDis As Double) As Point3d
        Dim RptPnt As Point3d
        RptPnt = SupGenMath.PntPolar(PriPnt, _
                                     SupGenMath.Azimuth(PriPnt, SecPnt), UseDis)
        RptPnt = SupGenMath.PntPolar(RptPnt, _
                                     SupGenMath.Azimuth(PriPnt, SecPnt) + 270, OfsDis)
        ' Example: PriPnt.Z 10, SecPnt.Z 20, plan length 100 and UseDis 25 give 10 + 10 * 0.25 =
        ' 12.5. PriPnt and SecPnt coincident in plan make the ratio a division by zero.
        SupExtPoint3d.SetElevAbsolute(RptPnt, PriPnt.Z + (SecPnt.Z - PriPnt.Z) * (UseDis / DistanceTo(PriPnt, SecPnt, False)))
        Return RptPnt
    End Function
    ''' <summary>
    ''' Mirror of PointLeft with the offset taken at the azimuth plus 90 degrees; the walks and the
    ''' elevation interpolation are otherwise the same.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function PointRight(ByVal PriPnt As Point3d, ByVal SecPnt As Point3d, ByVal UseDis As Double, ByVal OfsDis As Double) As Point3d
        Dim RptPnt As Point3d
        RptPnt = SupGenMath.PntPolar(PriPnt, _
                                     SupGenMath.Azimuth(PriPnt, SecPnt), UseDis)
        RptPnt = SupGenMath.PntPolar(RptPnt, _
                                     SupGenMath.Azimuth(PriPnt, SecPnt) + 90, OfsDis)
        SupExtPoint3d.SetElevAbsolute(RptPnt, PriPnt.Z + (SecPnt.Z - PriPnt.Z) * (UseDis / DistanceTo(PriPnt, SecPnt, False)))
        Return RptPnt
    End Function
    ''' <summary>
    ''' SecPnt sets only the direction. The result lies UseDis from PriPnt whatever the distance
    ''' between the two points, and it keeps PriPnt.Z because PointPolar does.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function PointTo(ByVal PriPnt As Point3d, ByVal SecPnt As Point3d, ByVal UseDis As Double) As Point3d
        Return PointPolar(PriPnt, SupGenMath.Azimuth(PriPnt, SecPnt), UseDis)
    End Function
    ''' <summary>
    ''' Azimuth is in degrees, measured clockwise from the +Y axis: sine drives X and cosine drives
    ''' Y. Example: from (0,0,5) with azimuth 90 and distance 10 the result is (10, about 6E-16, 5),
    ''' the tiny Y being cosine rounding. Z is copied from BegPnt.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function PointPolar(ByVal BegPnt As Point3d, ByVal UseAzi As Double, ByVal UseDis As Double) As Point3d
        'https://msdn.microsoft.com/en-us/library/cc353126.aspx
        Dim VY = BegPnt.Y + UseDis * Math.Cos(((UseAzi * Math.PI) / 180.0))
        Dim VX = BegPnt.X + UseDis * Math.Sin(((UseAzi * Math.PI) / 180.0))
        Dim VZ = BegPnt.Z
        Return New Point3d(VX, VY, VZ)
    End Function
    ''' <summary>
    ''' Rounds each axis on its own. Example with NumDec 0: 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Rounded(ByVal OrgPnt As Point3d, ByVal Optional NumDec As Integer = 2) As Point3d 'NOTE: Math.Round uses bankers rounding.
        Dim NewX As Double = Math.Round(OrgPnt.X, NumDec)
        Dim NewY As Double = Math.Round(OrgPnt.Y, NumDec)
        Dim NewZ As Double = Math.Round(OrgPnt.Z, NumDec)
        Dim NewPnt As New Point3d(NewX, NewY, NewZ)
        Return NewPnt
    End Function
    ''' <summary>
    ''' Scales each axis separately about BasPnt. Example: BasPnt (10,10,0), PrcPnt (12,14,0) and
    ''' factors (2,0.5,1) give offsets (4,2,0) and the result (14,12,0).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ScaleBy(ByVal PrcPnt As Point3d, ByVal BasPnt As Point3d, ByVal SclFac As Scale3d) As Point3d
        Dim DX As Double = (PrcPnt.X - BasPnt.X) * SclFac.X
        Dim DY As Double = (PrcPnt.Y - BasPnt.Y) * SclFac.Y
        Dim DZ As Double = (PrcPnt.Z - BasPnt.Z) * SclFac.Z
        Dim WrkPnt As New Point3d(BasPnt.X + DX, BasPnt.Y + DY, BasPnt.Z + DZ)
        Return WrkPnt
    End Function
    ''' <summary>
    ''' Builds a new Point3d with the new Z and assigns it to the caller's variable, which is why
    ''' the parameter is ByRef.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetElevAbsolute(ByRef WrkPnt As Point3d, ByVal NewElv As Double)
        WrkPnt = New Point3d(WrkPnt.X, WrkPnt.Y, NewElv)
    End Sub
    ''' <summary>
    ''' Sets WrkPnt.Z from RefPnt.Z plus a rise over their plan distance, the rise chosen by GrdMth.
    ''' Example over 50 units of plan distance: Degree 45 adds 50, Percent 2 adds 1, Ratio 4 adds
    ''' 12.5, Vertical 3 adds 3. A negative GrdVal lowers the point. X and Y are kept.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetElevByGrade(ByRef WrkPnt As Point3d, ByVal RefPnt As Point3d, ByVal GrdVal As Double, ByVal GrdMth As GradeMethod)
        Dim FulDis As Double = DistanceTo(RefPnt, WrkPnt, False)
        Dim AddElv As Double = RefPnt.Z
        Select Case GrdMth
            Case GradeMethod.Degree
                AddElv += (FulDis * System.Math.Tan(SupGenDouble.ToRadians(GrdVal)))
            Case GradeMethod.Percent
                AddElv += (FulDis * (GrdVal / 100))
            Case GradeMethod.Ratio
                ' Ratio is horizontal run per unit of rise, so a GrdVal of 0 divides by zero and
                ' gives an infinite or NaN elevation.
                AddElv += (FulDis / GrdVal)
            Case GradeMethod.Vertical
                AddElv += GrdVal
        End Select
        WrkPnt = New Point3d(WrkPnt.X, WrkPnt.Y, AddElv)
    End Sub
    ''' <summary>
    ''' Interpolates WrkPnt's elevation on the grade from PriPnt to SecPnt by its plan distance from
    ''' PriPnt. WrkPnt is not projected onto the line, so an off-line point uses its straight
    ''' distance from PriPnt, and points farther away than SecPnt are extrapolated.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetElevOnGrade(ByRef WrkPnt As Point3d, ByVal PriPnt As Point3d, ByVal SecPnt As Point3d)
        Dim NewElv As Double
        Dim EleDif As Double = SecPnt.Z - PriPnt.Z
        Dim FulDis As Double = DistanceTo(PriPnt, SecPnt, False)
        Dim PntDis As Double = DistanceTo(PriPnt, WrkPnt, False)
        ' Example: PriPnt.Z 100 and SecPnt.Z 104 are 40 units apart; a WrkPnt 10 units from PriPnt
        ' gets 100 + 4 * 0.25 = 101.
        NewElv = PriPnt.Z + (EleDif * (PntDis / FulDis))
        WrkPnt = New Point3d(WrkPnt.X, WrkPnt.Y, NewElv)
    End Sub
    ''' <summary>
    ''' West, East, North, South, Up and Down each shift a single axis by OfsDis, taking +Y as north
    ''' and +Z as up; a negative OfsDis moves the opposite way.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function West(ByVal PriPnt As Point3d, ByVal OfsDis As Double) As Point3d
        Return New Point3d(PriPnt.X - OfsDis, PriPnt.Y, PriPnt.Z)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function East(ByVal PriPnt As Point3d, ByVal OfsDis As Double) As Point3d
        Return New Point3d(PriPnt.X + OfsDis, PriPnt.Y, PriPnt.Z)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function North(ByVal PriPnt As Point3d, ByVal OfsDis As Double) As Point3d
        Return New Point3d(PriPnt.X, PriPnt.Y + OfsDis, PriPnt.Z)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function South(ByVal PriPnt As Point3d, ByVal OfsDis As Double) As Point3d
        Return New Point3d(PriPnt.X, PriPnt.Y - OfsDis, PriPnt.Z)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Up(ByVal PriPnt As Point3d, ByVal OfsDis As Double) As Point3d
        Return New Point3d(PriPnt.X, PriPnt.Y, PriPnt.Z + OfsDis)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Down(ByVal PriPnt As Point3d, ByVal OfsDis As Double) As Point3d
        Return New Point3d(PriPnt.X, PriPnt.Y, PriPnt.Z - OfsDis)
    End Function
    ''' <summary>
    ''' Rise over plan run, positive when SecPnt is higher. Example: (0,0,0) to (10,0,2) gives 0.2.
    ''' Points coincident in plan give 0 instead of dividing by zero.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function SlopeTo(ByVal PriPnt As Point3d, ByVal SecPnt As Point3d) As Double
        Dim RptVal As Double = 0
        Dim VrtDis As Double = SecPnt.Z - PriPnt.Z
        Dim HrzDis As Double = PriPnt.DistanceTo(SecPnt, False)
        If HrzDis > 0 And VrtDis <> 0 Then
            RptVal = VrtDis / HrzDis
        End If
        Return RptVal
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function To2D(ByVal CnvPnt As Point3d) As Point2d
        Return New Point2d(CnvPnt.X, CnvPnt.Y)
    End Function
    ''' <summary>
    ''' Joins X and Y with a comma; an empty FmtStr gives Double's default formatting.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToStringXY(ByVal CnvPnt As Point3d, Optional ByVal FmtStr As String = "") As String
        Return CnvPnt.X.ToString(FmtStr) + "," + CnvPnt.Y.ToString(FmtStr)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToStringXYZ(ByVal CnvPnt As Point3d, Optional ByVal FmtStr As String = "") As String
        Return CnvPnt.X.ToString(FmtStr) + "," + CnvPnt.Y.ToString(FmtStr) + "," + CnvPnt.Z.ToString(FmtStr)
    End Function
    ''' <summary>
    ''' Northing first, with default formatting and no format argument.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToStringYX(ByVal CnvPnt As Point3d) As String
        Return CnvPnt.Y.ToString + "," + CnvPnt.X.ToString
    End Function
    ''' <summary>
    ''' Classifies ChkPnt against the directed line BegPnt to EndPnt in plan by the sign of a 2D
    ''' cross product. Example with BegPnt (0,0) and EndPnt (10,0): ChkPnt (5,3) gives 3 * 10 - 0 *
    ''' 5 = 30, so Left, and (5,-3) gives Right. Because the zero test is exact, near-collinear
    ''' points with rounding noise fall to Left or Right.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function WhichSide(ByVal ChkPnt As Point3d, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Integer
        Dim DetVal As Double = (((ChkPnt.Y - BegPnt.Y) * (EndPnt.X - BegPnt.X)) _
                                - ((EndPnt.Y - BegPnt.Y) * (ChkPnt.X - BegPnt.X)))
        If DetVal > 0 Then
            Return ePosition.Left
        ElseIf DetVal = 0 Then
            ' Collinear case. When ChkPnt lies in EndPnt's direction from BegPnt within 0.001
            ' degrees, it is OnLine up to EndPnt's distance and Beyond past it. Example: ChkPnt
            ' (15,0) is 15 from BegPnt against 10, so Beyond.
            If SupGenDouble.FuzzEqual(SupGenMath.Azimuth(BegPnt, EndPnt), SupGenMath.Azimuth(BegPnt, ChkPnt), 0.001) Then
                If DistanceTo(BegPnt, ChkPnt, False) <= DistanceTo(BegPnt, EndPnt, False) Then
                    Return ePosition.OnLine
                Else
                    Return ePosition.Beyond
                End If
            Else
                ' Otherwise ChkPnt lies on the far side of BegPnt, so distances are measured from
                ' EndPnt instead. Example: ChkPnt (-5,0) is 15 from EndPnt against 10, so Beyond.
                If DistanceTo(EndPnt, ChkPnt, False) <= DistanceTo(EndPnt, BegPnt, False) Then
                    Return ePosition.OnLine
                Else
                    Return ePosition.Beyond
                End If
            End If
        Else
            Return ePosition.Right
        End If
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToList(ByVal PntArr() As Point3d) As List(Of Point3d)
        Dim RptLst As New List(Of Point3d)
        For Each UsePnt As Point3d In PntArr
            RptLst.Add(UsePnt)
        Next
        Return RptLst
    End Function
    ''' <summary>
    ''' Signed polygon area by the trapezoid form of the shoelace formula: (x2 - x1) * (y2 + y1) / 2
    ''' summed over every edge, including the wrap from the last vertex to the first. Clockwise
    ''' rings give a positive result, matching Clockwise. Fewer than three points give 0.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Area(ByVal ChkLst As List(Of Point3d)) As Double
        Dim ValVal As Double = 0
        Dim PtsGrp As List(Of Point3d)
        Dim NxtIdx As Integer
        If ChkLst.Count >= 3 Then
            PtsGrp = New List(Of Point3d)(ChkLst.ToArray)
            ' The closing duplicate is dropped from a copy, so the caller's list is untouched; the
            ' wrap edge is supplied by the index below instead.
            If SupGenMath.PntEqual(PtsGrp(PtsGrp.Count - 1), PtsGrp(0), False, 0.00000001) Then ' Remove Close Entry
                PtsGrp.RemoveAt(PtsGrp.Count - 1)
            End If
            For BasIdx As Integer = 0 To PtsGrp.Count - 1
                ' The final vertex pairs with index 0 to close the ring.
                NxtIdx = IIf(BasIdx < PtsGrp.Count - 1, BasIdx + 1, 0)
                ' Example ring (0,0),(0,1),(1,1),(1,0): only the top edge contributes, (1 - 0) *
                ' (1 + 1) / 2 = 1, so this clockwise square has area 1, and the reverse order
                ' gives -1.
                ValVal += ((PtsGrp(NxtIdx).X - PtsGrp(BasIdx).X) * (PtsGrp(NxtIdx).Y + PtsGrp(BasIdx).Y)) / 2
            Next
        End If
        Return ValVal
    End Function
    ''' <summary>
    ''' Arithmetic mean of each axis. An empty list divides 0 by 0 and returns NaN coordinates
    ''' rather than throwing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Average(ByVal PntLst As List(Of Point3d)) As Point3d
        Dim NewX As Double
        Dim NewY As Double
        Dim NewZ As Double
        For Each SrcPnt As Point3d In PntLst
            NewX += SrcPnt.X
            NewY += SrcPnt.Y
            NewZ += SrcPnt.Z
        Next
        NewX = NewX / PntLst.Count.ToDouble
        NewY = NewY / PntLst.Count.ToDouble
        NewZ = NewZ / PntLst.Count.ToDouble
        Dim NewPnt As New Point3d(NewX, NewY, NewZ)
        Return NewPnt
    End Function
    ''' <summary>
    ''' For each vertex, builds a segment of length VecLen along the direction that
    ''' SupGenMath.AzimuthMiddle returns between the directions to its neighbours, with ClkWis
    ''' passed on to it. End vertices have one neighbour, so the missing direction is the reverse of
    ''' the existing one. At least two points are needed: with one, the last-vertex branch reads
    ''' index -1 and throws.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Bisectors(ByVal PntLst As List(Of Point3d), ByVal VecLen As Double, _
                              Optional ByVal ClkWis As Boolean = True) As List(Of Segment)
        Dim RptLst As New List(Of Segment)
        Dim PriAzi As Double
        Dim SecAzi As Double
        Dim BisAzi As Double
        Dim NxtPnt As Point3d
        Dim PrvPnt As Point3d
        Dim NewSeg As Segment
        For BasIdx As Integer = 0 To PntLst.Count - 1
            PriAzi = 0
            SecAzi = 0
            If BasIdx < PntLst.Count - 1 Then
                SecAzi = SupGenMath.Azimuth(PntLst(BasIdx), PntLst(BasIdx + 1))
                If BasIdx = 0 Then
                    PriAzi = SecAzi + 180
                Else
                    PriAzi = SupGenMath.Azimuth(PntLst(BasIdx), PntLst(BasIdx - 1))
                End If
            Else
                PriAzi = SupGenMath.Azimuth(PntLst(BasIdx), PntLst(BasIdx - 1))
                SecAzi = PriAzi + 180
            End If
            ' Points one unit along each direction are the three-point input AzimuthMiddle takes;
            ' the first is built from PriAzi, the direction to the previous vertex, and the second
            ' from SecAzi.
            NxtPnt = SupGenMath.PntPolar(PntLst(BasIdx), PriAzi, 1)
            PrvPnt = SupGenMath.PntPolar(PntLst(BasIdx), SecAzi, 1)
            BisAzi = SupGenMath.AzimuthMiddle(PntLst(BasIdx), NxtPnt, PrvPnt, ClkWis)
            NewSeg = New Segment
            NewSeg.BegPnt = PntLst(BasIdx)
            NewSeg.EndPnt = SupGenMath.PntPolar(NewSeg.BegPnt, BisAzi, VecLen)
            RptLst.Add(NewSeg)
        Next
        Return RptLst
    End Function
    ''' <summary>
    ''' Reduces a point list to one representative point. One point is returned as it is and two
    ''' give their plan midpoint, whatever CalMth is; otherwise a closing duplicate is dropped and
    ''' CalMth picks the rule. An empty list throws when the closing check reads index -1. The work
    ''' is done on a copy of the list.
    ''' </summary>
    Public Function Centroid(ByVal ChkLst As List(Of Point3d), _
                             Optional ByVal CalMth As CentroidMethod = CentroidMethod.Standard) As Point3d
        Dim NewPnt As New Point3d
        Dim WrkLst As List(Of Point3d)
        Dim MedLen As List(Of Double)
        Dim MedWid As List(Of Double)
        Dim MedEle As List(Of Double)
        Dim AvgWid As Double
        Dim AvgLen As Double
        Dim AvgEle As Double
        Dim SumWid As Double
        Dim SumLen As Double
        Dim SumEle As Double
        Dim UseExt As Extents3d
        Dim TmpLst As List(Of Point3d)
        Dim AreVal As Double
        Dim StrDex As Double
        Dim StrDey As Double
        Dim StrDez As Double
        Dim StrXct As Double
        Dim StrYct As Double
        Dim StrZct As Double
        'Standard Calc Rules
        Dim TmpPnt As Point3d
        Dim BegIdx As Integer
        Dim EndIdx As UInteger
        Dim CroSum As Double
        Dim CtrPnt As Point3d
        Dim HWPtsLft As Point3d
        Dim HWPtsRgt As Point3d
        WrkLst = New List(Of Point3d)(ChkLst.ToArray)
        If WrkLst.Count = 1 Then
            NewPnt = WrkLst(0)
        ElseIf WrkLst.Count = 2 Then
            NewPnt = HalfWayTo(WrkLst(0), WrkLst(1))
        Else
            ' Extents come from the list as given; a closing duplicate sits on the first vertex,
            ' so it does not change them.
            UseExt = Extents(ChkLst)
            If SupGenMath.PntEqual(WrkLst(WrkLst.Count - 1), WrkLst(0), False, 0.00000001) Then ' Remove Close Entry
                WrkLst.RemoveAt(WrkLst.Count - 1)
            End If
            Select Case CalMth
                ' Plain mean of the distinct vertices, so dense runs of vertices pull the result
                ' toward them.
                Case CentroidMethod.Average
                    For Each CurPnt As Point3d In WrkLst
                        SumWid += CurPnt.Y
                        SumLen += CurPnt.X
                        SumEle += CurPnt.Z
                    Next
                    AvgWid = SumWid / WrkLst.Count.ToDouble
                    AvgLen = SumLen / WrkLst.Count.ToDouble
                    AvgEle = SumEle / WrkLst.Count.ToDouble
                    NewPnt = New Point3d(AvgLen, AvgWid, AvgEle)
                ' Median of each axis taken separately by SupGenDouble.Median, so the result need
                ' not be one of the input points.
                Case CentroidMethod.Median
                    MedWid = New List(Of Double)
                    MedLen = New List(Of Double)
                    MedEle = New List(Of Double)
                    For Each CurPnt As Point3d In WrkLst
                        MedWid.Add(CurPnt.Y)
                        MedLen.Add(CurPnt.X)
                        MedEle.Add(CurPnt.Z)
                    Next
                    NewPnt = New Point3d(SupGenDouble.Median(MedLen), SupGenDouble.Median(MedWid), SupGenDouble.Median(MedEle))
                ' Area-weighted polygon centroid. Coordinates are first shifted by the extents
                ' minimum so the cross products stay small for drawings far from the origin, and
                ' the shift is added back at the end. Z is weighted with the same cross products
                ' as X and Y.
                Case CentroidMethod.Standard 'Calculates positive area only
                    TmpLst = New List(Of Point3d)
                    For Each SrcPnt As Point3d In WrkLst
                        StrDex = SrcPnt.X - UseExt.MinPoint.X
                        StrDey = SrcPnt.Y - UseExt.MinPoint.Y
                        StrDez = SrcPnt.Z - UseExt.MinPoint.Z
                        TmpLst.Add(New Point3d(StrDex, StrDey, StrDez))
                    Next
                    ' Area is taken on the unshifted list, since translation does not change area,
                    ' and Area drops the closing duplicate itself.
                    AreVal = Area(ChkLst)
                    WrkLst = New List(Of Point3d)(TmpLst.ToArray)
                    For BegIdx = 0 To WrkLst.Count - 1
                        ' EndIdx wraps the last vertex back to 0 to close the ring.
                        EndIdx = IIf(BegIdx < WrkLst.Count - 1, BegIdx + 1, 0)
                        TmpPnt = WrkLst(BegIdx)
                        ' Cross product of consecutive shifted vertices; summed over the ring it
                        ' is twice the area, positive for counter-clockwise order.
                        CroSum = TmpPnt.X * WrkLst(EndIdx).Y - WrkLst(EndIdx).X * WrkLst(BegIdx).Y
                        StrXct += (WrkLst(BegIdx).X + WrkLst(EndIdx).X) * CroSum
                        StrYct += (WrkLst(BegIdx).Y + WrkLst(EndIdx).Y) * CroSum
                        StrZct += (WrkLst(BegIdx).Z + WrkLst(EndIdx).Z) * CroSum
                    Next
                    ' Centroid formula, sum / (6 * area). A ring with zero area divides by zero
                    ' here. Example: the square (0,0),(0,2),(2,2),(2,0) has an X sum of -24 and
                    ' area 4, so X comes out as -24 / 24 = -1 before the sign check below.
                    StrYct = StrYct / (6.0 * AreVal)
                    StrXct = StrXct / (6.0 * AreVal)
                    StrZct = StrZct / (6.0 * AreVal)
                    ' Area is positive for clockwise rings while the cross sum is positive for
                    ' counter-clockwise ones, so the quotients come out negated. Shifted
                    ' coordinates are never below zero, so a negative X shows this, and all three
                    ' axes are negated together, giving (1,1) for the square example.
                    If StrXct < 0 Then
                        StrXct = -StrXct
                        StrYct = -StrYct
                        StrZct = -StrZct
                    End If
                    StrYct += UseExt.MinPoint.Y
                    StrXct += UseExt.MinPoint.X
                    StrZct += UseExt.MinPoint.Z
                    NewPnt = New Point3d(StrXct, StrYct, StrZct)
                ' Centre of the bounding box; for a concave shape it can lie outside the outline.
                Case CentroidMethod.HalfExtents 'Is half way between the extents
                    CtrPnt = UseExt.Center
                    NewPnt = CtrPnt
                ' Starts from the bounding-box centre and, when SupGenMath.PntInPoly reports it
                ' outside the outline, moves it to the middle of a horizontal chord through it.
                Case CentroidMethod.AlwaysInside
                    CtrPnt = UseExt.Center
                    If SupGenMath.PntInPoly(CtrPnt, UseExt, ChkLst, True) = False Then
                        WrkLst = Closed(WrkLst, True)
                        ' Horizontal probe segments run from the centre to the left and right
                        ' sides of the extents and are intersected with the closed outline.
                        HWPtsLft = New Point3d(CtrPnt.X - UseExt.Width * 0.5, CtrPnt.Y, CtrPnt.Z)
                        HWPtsRgt = New Point3d(CtrPnt.X + UseExt.Width * 0.5, CtrPnt.Y, CtrPnt.Z)
                        TmpLst = Intersects(WrkLst, CtrPnt, HWPtsLft)
                        ' A chord is used only when a probe meets the outline exactly twice. The
                        ' left probe is tried first; if neither probe gives two hits, the
                        ' bounding-box centre is kept.
                        If TmpLst.Count <> 2 Then
                            TmpLst = Intersects(WrkLst, CtrPnt, HWPtsRgt)
                        End If
                        If TmpLst.Count = 2 Then
                            CtrPnt = HalfWayTo(TmpLst(0), TmpLst(1))
                        End If
                    End If
                    ' Whatever the plan position, Z is set to the lowest elevation in the list.
                    NewPnt = New Point3d(CtrPnt.X, CtrPnt.Y, SupGenDouble.Minimum(Elevations(ChkLst)))
            End Select
        End If
        Return NewPnt
    End Function
    ''' <summary>
    ''' Copies the list and makes its closure match SetCls. True appends the first point unless the
    ''' last already equals it within ErrDis; False removes such a trailing copy. At most one point
    ''' is added or removed. An empty list throws on index -1.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Closed(ByVal ChkLst As List(Of Point3d), ByVal SetCls As Boolean, _
                           Optional ByVal ErrDis As Double = 0.00000001) As List(Of Point3d)
        Dim RptLst As List(Of Point3d)
        RptLst = New List(Of Point3d)(ChkLst.ToArray)
        If SetCls Then
            If SupGenMath.PntEqual(RptLst(RptLst.Count - 1), RptLst(0), False, ErrDis) = False Then
                RptLst.Add(RptLst(0))
            End If
        Else
            If SupGenMath.PntEqual(RptLst(RptLst.Count - 1), RptLst(0), False, ErrDis) Then
                RptLst.RemoveAt(RptLst.Count - 1)
            End If
        End If
        Return RptLst
    End Function
    ''' <summary>
    ''' Fuzzy membership test: each axis must differ by strictly less than FuzVal, a box rather than
    ''' a sphere. Example with FuzVal 0.01: (0.009,0.009,0.009) matches the origin though it is
    ''' about 0.0156 away. A FuzVal of 0 never matches.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Contains(ByVal PntLst As List(Of Point3d), ByVal ChkPnt As Point3d, ByVal FuzVal As Double) As Boolean
        Dim RptVal As Boolean = False
        For PtnIdx As Integer = 0 To PntLst.Count - 1
            Dim WrkPnt = PntLst(PtnIdx)
            If Math.Abs(WrkPnt.X - ChkPnt.X) < FuzVal Then
                If Math.Abs(WrkPnt.Y - ChkPnt.Y) < FuzVal Then
                    If Math.Abs(WrkPnt.Z - ChkPnt.Z) < FuzVal Then
                        RptVal = True
                        Exit For
                    End If
                End If
            End If
        Next
        Return RptVal
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Contains(ByVal PriLst As List(Of Point3d), ByVal SecLst As List(Of Point3d)) As List(Of Point3d)
        Dim RptLst As New List(Of Point3d)
        For Each ChkPnt As Point3d In PriLst
            If SecLst.Contains(ChkPnt, 0.00000001) Then
                RptLst.Add(ChkPnt)
            End If
        Next
        Return RptLst
    End Function
    ''' <summary>
    ''' Adds ChkPnt only when the list holds no point equal to it under the list's default Point3d
    ''' equality; the list object itself is changed.
    ''' </summary>
    Public Sub CheckAdd(ByRef WrkLst As List(Of Point3d), ByVal ChkPnt As Point3d)
        If WrkLst.IndexOf(ChkPnt) = -1 Then
            WrkLst.Add(ChkPnt)
        End If
    End Sub
    ''' <summary>
    ''' Uses the same edge sum as Area, where a positive sum means clockwise. Fewer than three
    ''' points give False, and so does a ring with zero area.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Clockwise(ByVal PntLst As List(Of Point3d)) As Boolean
        'Returns true when clockwise, False When Counterclockwise
        Dim ValVal As Double = 0
        Dim PntOne As Point3d
        Dim PntTwo As Point3d
        Dim PtsArr() As Point3d
        If PntLst.Count > 2 Then
            PtsArr = PntLst.ToArray
            ' The points are copied to an array and the first is repeated at the end so the loop
            ' covers the closing edge; an already closed list only adds a zero-length edge, which
            ' contributes nothing.
            ReDim Preserve PtsArr(0 To UBound(PtsArr) + 1)
            PtsArr(UBound(PtsArr)) = PtsArr(0)
            For FstPnt As UInteger = 0 To CType(UBound(PtsArr) - 1, UInteger)
                PntOne = PtsArr(FstPnt)
                PntTwo = PtsArr(FstPnt + 1)
                ValVal += ((PntTwo.X - PntOne.X) * (PntTwo.Y + PntOne.Y)) / 2
            Next
        End If
        Return ValVal > 0
    End Function
    ''' <summary>
    ''' Returns the point nearest RefPnt in plan; the first one wins ties. With MinDis above 0 only
    ''' points within MinDis qualify, and when none do the default Point3d, the origin, comes back,
    ''' as it does for an empty list. A single-point list returns that point without checking
    ''' MinDis.
    ''' </summary>
    Public Function ClosestTo(ByVal ChkLst As List(Of Point3d), ByVal RefPnt As Point3d, _
                              Optional ByVal MinDis As Double = 0) As Point3d
        Dim RptPnt As New Point3d()
        Dim CurDis As Double
        Dim ChkDis As Double
        If ChkLst.Count = 1 Then
            RptPnt = ChkLst(0)
        ElseIf ChkLst.Count > 0 Then
            CurDis = Double.MaxValue
            For Each UsePnt As Point3d In ChkLst
                ChkDis = DistanceTo(RefPnt, UsePnt, False)
                If MinDis > 0 Then
                    If ChkDis <= MinDis AndAlso ChkDis < CurDis Then
                        CurDis = ChkDis
                        RptPnt = UsePnt
                    End If
                ElseIf ChkDis < CurDis Then
                    CurDis = ChkDis
                    RptPnt = UsePnt
                End If
            Next
        End If
        Return RptPnt
    End Function
    ''' <summary>
    ''' Adds intermediate points along the list's path and returns the original vertices and the new
    ''' points sorted by distance along the path. Only level lists are handled; any change in
    ''' elevation returns an empty list.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Densified(ByVal ChkLst As List(Of Point3d), ByVal TarDis As Double) As List(Of Point3d)
        Dim RptLst As List(Of Point3d) = New List(Of Point3d)
        Dim OthLst As List(Of Point3d)
        Dim StdDis As Double
        Dim OthDis As SortedDictionary(Of Double, Point3d)
        If ChkLst.IsFlat = False Then
            Return RptLst
        End If
        OthDis = New SortedDictionary(Of Double, Point3d)
        ' ToPolyline builds a lightweight Polyline for a level list, which this Using block relies
        ' on; the entity is disposed at the end and never added to a database.
        Using ActPln As Polyline = ChkLst.ToPolyline
            For Each UsePnt As Point3d In ActPln.GetPoints
                StdDis = ActPln.GetDistAtPoint(UsePnt)
                ' Points are keyed by station, so the SortedDictionary orders the output along the
                ' path; when a station is already present, for example an added point landing on a
                ' vertex, the first point stored is kept.
                If OthDis.ContainsKey(StdDis) = False Then
                    OthDis.Add(StdDis, UsePnt)
                End If
            Next
            ' The extra points come from the polyline's Points(TarDis) extension.
            OthLst = ActPln.Points(TarDis)
            For Each UsePnt As Point3d In OthLst
                StdDis = ActPln.GetDistAtPoint(UsePnt)
                If OthDis.ContainsKey(StdDis) = False Then
                    OthDis.Add(StdDis, UsePnt)
                End If
            Next
        End Using
        For Each UsePnt As KeyValuePair(Of Double, Point3d) In OthDis
            RptLst.Add(UsePnt.Value)
        Next
        Return RptLst
    End Function
    ''' <summary>
    ''' Adds a DBPoint to model space for each point, with the database defaults for layer and other
    ''' properties, and echoes the elapsed time. The points are added through the top transaction,
    ''' so the caller must have a transaction open on the active database and commit it.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub Draw(ByRef PntLst As List(Of Point3d))
        Dim StrTim As Date = Now
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating Point Objects ... ", False)
        SupGenSystem.DoEvents()
        Dim CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
        Dim CurBlk As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
        For Each PntPnt As Point3d In PntLst
            Using NewNod As New DBPoint(PntPnt)
                NewNod.SetDatabaseDefaults()
                CurBlk.AppendEntity(NewNod)
                CurTrn.AddNewlyCreatedDBObject(NewNod, True)
            End Using
        Next
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating Point Objects ... " + _
                          Now.Subtract(StrTim).TotalSeconds.ToString("0.000 Seconds"), True)
        SupGenSystem.DoEvents()
    End Sub
    ''' <summary>
    ''' Even-odd ray test in plan that counts the edges a horizontal ray from ChkPnt toward -X
    ''' crosses. Open and closed lists both work, because the first edge is paired with the last
    ''' vertex. A point within 0.0001 of any vertex on every axis returns False.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Encloses(ByVal BndPts As List(Of Point3d), ByVal ChkPnt As Point3d) As Boolean
        Dim RptVal As Boolean = False
        Dim PrvPnt As Integer
        If Contains(BndPts, ChkPnt, 0.0001) = False Then
            PrvPnt = BndPts.Count - 1    ' this will be the point before the first one
            For CurPnt As Integer = 0 To BndPts.Count - 1
                ' point-in-polygon algorithm: the short but tricksy bit.
                ' To understand what's going on here, you probably need to
                ' do some diagrams.  Note that this only works when both if
                ' statements have different truth values (ie the point is up
                ' or down relative to both vertices: not at the same level as
                ' one or the other)
                ' Either the ith vertex is below and the jth vertex is above (or at the same level),
                ' or the jth vertex is below and the ith vertex is above (or at the same level)
                If ((BndPts(CurPnt).Y < ChkPnt.Y AndAlso BndPts(PrvPnt).Y >= ChkPnt.Y) OrElse _
                    (BndPts(PrvPnt).Y < ChkPnt.Y AndAlso BndPts(CurPnt).Y >= ChkPnt.Y)) Then
                    ' X at which the edge crosses ChkPnt's Y. The straddle test above makes the
                    ' two Y values differ, so this division is never by zero. Example: square
                    ' (0,0),(10,0),(10,10),(0,10) and ChkPnt (5,5): only the edge from (0,10) to
                    ' (0,0) crosses to its left, at X 0, so the result is True.
                    If BndPts(CurPnt).X + (ChkPnt.Y - BndPts(CurPnt).Y) / _
                       (BndPts(PrvPnt).Y - BndPts(CurPnt).Y) * _
                       (BndPts(PrvPnt).X - BndPts(CurPnt).X) < ChkPnt.X Then
                        RptVal = Not RptVal  'invert the IsInside flag
                    End If
                End If
                PrvPnt = CurPnt    'jth is behind the new ith next time round
            Next
        End If
        Return RptVal
    End Function
    ''' <summary>
    ''' True only when every point of ChkLst passes the ray test. An empty ChkLst gives True, and a
    ''' point sitting on a vertex of OutLst makes the result False.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Encloses(ByVal OutLst As List(Of Point3d), ByVal ChkLst As List(Of Point3d)) As Boolean
        Dim RptVal As Boolean = True
        For Each CurPnt As Point3d In ChkLst
            If Encloses(OutLst, CurPnt) = False Then
                RptVal = False
                Exit For
            End If
        Next
        Return RptVal
    End Function
    ''' <summary>
    ''' Delegates to SupGenMath.PntInPoly with the list's extents; CntEdg is passed through
    ''' unchanged.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Encloses(ByVal ChkLst As List(Of Point3d), ByVal ChkPnt As Point3d, ByVal CntEdg As Boolean) As Boolean
        Dim RptVal As Boolean = False
        Dim ActExt As Extents3d = Extents(ChkLst)
        Return SupGenMath.PntInPoly(ChkPnt, ActExt, ChkLst, CntEdg)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Elevations(ByVal ChkLst As List(Of Point3d)) As List(Of Double)
        Dim RptLst As New List(Of Double)(ChkLst.Count)
        For Each CurPnt As Point3d In ChkLst
            RptLst.Add(CurPnt.Z)
        Next
        Return RptLst
    End Function
    ''' <summary>
    ''' Drops the first and last points. A two-point list is returned as the same list object, not a
    ''' copy, so changes to the result reach the input; one or no points give an empty list.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function EndsStriped(ByVal PrcPts As List(Of Point3d)) As List(Of Point3d)
        Dim RptLst As New List(Of Point3d)
        If PrcPts.Count = 2 Then
            RptLst = PrcPts
        ElseIf PrcPts.Count > 2 Then
            For PrcIdx As Integer = 1 To PrcPts.Count - 2
                RptLst.Add(PrcPts(PrcIdx))
            Next
        End If
        Return RptLst
    End Function
    ''' <summary>
    ''' Exact Point3d.Equals test on the last point; an empty list gives False.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function EndsWith(ByVal PntLst As List(Of Point3d), ByVal ChkPnt As Point3d) As Boolean
        If PntLst.Count > 0 Then
            EndsWith = PntLst(PntLst.Count - 1).Equals(ChkPnt) = True
        Else
            EndsWith = False
        End If
    End Function
    ''' <summary>
    ''' Grows a default Extents3d by every point; an empty list returns that default value
    ''' unchanged.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Extents(ByVal ChkLst As List(Of Point3d)) As Extents3d
        Dim RptExt As Extents3d = New Extents3d
        For Each CurPnt As Point3d In ChkLst
            RptExt.AddPoint(CurPnt)
        Next
        Return RptExt
    End Function
    ''' <summary>
    ''' There is no empty check, so an empty list throws.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function First(ByVal ChkLst As List(Of Point3d)) As Point3d
        Return ChkLst(0)
    End Function
    ''' <summary>
    ''' Assigns a new list at elevation NewElv to the caller's variable; other references to the old
    ''' list keep their Z values.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub Flatten(ByRef ChkPts As List(Of Point3d), Optional ByVal NewElv As Double = 0)
        Dim NewLst As New List(Of Point3d)
        For Each CurPnt As Point3d In ChkPts
            NewLst.Add(New Point3d(CurPnt.X, CurPnt.Y, NewElv))
        Next
        ChkPts = New List(Of Point3d)(NewLst.ToArray)
    End Sub
    <System.Runtime.CompilerServices.Extension()>
    Public Function Flattened(ByVal PrcPts As List(Of Point3d), Optional ByVal NewElv As Double = 0) As List(Of Point3d)
        Dim NewLst As New List(Of Point3d)
        For Each CurPnt As Point3d In PrcPts
            NewLst.Add(New Point3d(CurPnt.X, CurPnt.Y, NewElv))
        Next
        Return NewLst
    End Function
    ''' <summary>
    ''' Regrades points BegIdx to EndIdx - 1 onto a straight grade between the elevations at BegIdx
    ''' and EndIdx, in proportion to cumulative plan length. Both end elevations and all X and Y
    ''' values are kept, and EndIdx -1 means the last point. The list is changed in place, and the
    ''' function always returns True.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GradeAll(ByRef PrcLst As List(Of Point3d), ByVal Optional BegIdx As Integer = 0, ByVal Optional EndIdx As Integer = -1) As Boolean
        EndIdx = IIf(EndIdx = -1, PrcLst.Count - 1, EndIdx)
        Dim BegEle As Double = PrcLst(BegIdx).Z
        Dim EndEle As Double = PrcLst(EndIdx).Z
        Dim StrVrt As Double = EndEle - BegEle
        Dim TtlLen As Double = 0
        For SegLen As Integer = BegIdx To EndIdx - 1
            TtlLen += SupGenMath.Distance(PrcLst(SegLen), PrcLst(SegLen + 1), False)
        Next
        Dim PrvLen As Double = 0
        For Index As Integer = BegIdx To EndIdx - 1
            ' Example: plan stations 0, 30 and 100 with end elevations 10 and 20 give the middle
            ' point 10 + 10 * 30 / 100 = 13. A total length of zero gives 0 / 0 and NaN
            ' elevations.
            Dim RelVal As Double = PrvLen / TtlLen
            Dim GrdVal As Double = StrVrt * RelVal
            Dim NewEle As Double = BegEle + GrdVal
            ' Change the Z but retain the X and Y value
            PrcLst(Index) = New Point3d(PrcLst(Index).X, PrcLst(Index).Y, NewEle)
            PrvLen += SupGenMath.Distance(PrcLst(Index), PrcLst(Index + 1), False)
        Next
        Return True
    End Function
    ''' <summary>
    ''' Returns a two-item list, the lowest point first and the highest second, with the first point
    ''' found winning ties. One point can fill both slots when it is the only point or all points
    ''' are level. An empty list returns (0,0,Double.MaxValue) and (0,0,Double.MinValue).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function HighLow(ByVal WrkLst As List(Of Point3d)) As List(Of Point3d)
        Dim LowPnt As Point3d = New Point3d(0, 0, Double.MaxValue)
        Dim HghPnt As Point3d = New Point3d(0, 0, Double.MinValue)
        For Each CurPnt As Point3d In WrkLst
            If CurPnt.Z < LowPnt.Z Then
                LowPnt = CurPnt
            End If
            If CurPnt.Z > HghPnt.Z Then
                HghPnt = CurPnt
            End If
        Next
        Dim RptLst As New List(Of Point3d) 'Puts Low first
        RptLst.Add(LowPnt)
        RptLst.Add(HghPnt)
        Return RptLst
    End Function
    ''' <summary>
    ''' Convex hull in plan by wrapping. From the lowest point, leftmost on a tie, it repeatedly
    ''' adds the remaining point with the smallest HullAngle pseudo-angle not below the previous
    ''' edge's angle, tracing the hull counter-clockwise. It stops when the edge back to the start
    ''' is at least as good as any candidate, or when no candidates remain.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function HullGraham(ByVal PntLst As List(Of Point3d)) As List(Of Point3d)
        Dim CurPnt As Point3d
        Dim BasPnt As Point3d
        Dim PrvPnt As Point3d
        Dim HulPts As List(Of Point3d)
        Dim PriAng As Double
        Dim SecAng As Double
        Dim TarVal As Double
        ' The four extreme points from InteriorPts form a quadrilateral inside the hull. Points
        ' inside it cannot be hull vertices and are removed before wrapping, while the four
        ' corners stay because Encloses rejects points on vertices.
        Dim IntPts As List(Of Point3d) = Closed(InteriorPts(PntLst), True, 0.00000001)
        Dim VerLst As List(Of Point3d) = RemoveInside(PntLst, IntPts)
        BasPnt = VerLst(0)
        For Each CurPnt In VerLst
            If CurPnt.Y < BasPnt.Y OrElse (CurPnt.Y = BasPnt.Y AndAlso CurPnt.X < BasPnt.X) Then
                BasPnt = CurPnt
            End If
        Next
        PriAng = 0
        HulPts = New List(Of Point3d)
        HulPts.Add(BasPnt)
        ' The start point is taken out of the candidates and is instead tested on its own each
        ' round as the closing target.
        VerLst.Remove(BasPnt)
        Do
            BasPnt = VerLst(0)
            SecAng = 3600
            PrvPnt = HulPts(HulPts.Count - 1)
            For Each CurPnt In VerLst
                TarVal = HullAngle(PrvPnt.X, PrvPnt.Y, CurPnt.X, CurPnt.Y)
                ' A candidate coincident with the last hull point scores 3600 in HullAngle, and
                ' SecAng starts at 3600, so such a point never qualifies.
                If TarVal >= PriAng AndAlso SecAng > TarVal Then
                    SecAng = TarVal
                    BasPnt = CurPnt
                End If
            Next
            ' Closing test: if the edge back to the start has an allowed angle no larger than the
            ' best candidate's, the hull is complete.
            TarVal = HullAngle(PrvPnt.X, PrvPnt.Y, HulPts(0).X, HulPts(0).Y)
            If TarVal >= PriAng AndAlso SecAng >= TarVal Then
                Exit Do
            End If
            HulPts.Add(BasPnt)
            VerLst.Remove(BasPnt)
            PriAng = SecAng
        Loop While VerLst.Count > 0
        Return HulPts
    End Function
    ''' <summary>
    ''' Convex hull in plan by gift wrapping from the leftmost point, the first such point on ties,
    ''' after the same quadrilateral prefilter as HullGraham. Each step takes, from candidates other
    ''' than the current and previous hull points, the one with the smallest SupGenMath.Angle3P
    ''' value at the current point. Wrapping stops on returning to the start or when no candidate
    ''' remains, and the start is not repeated at the end.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function HullJarvis(ByVal PntLst As List(Of Point3d)) As List(Of Point3d)
        Dim StpRes As Boolean
        Dim MinVal As Double
        Dim RefPnt As Point3d
        Dim PrvPnt As Point3d
        Dim HulNdx As Integer
        Dim NexVal As Double
        Dim RotAng As Double
        Dim FndIdx As Integer
        Dim IntPts As List(Of Point3d) = Closed(InteriorPts(PntLst), True, 0.00000001)
        Dim VerLst As List(Of Point3d) = RemoveInside(PntLst, IntPts)
        Dim HulPts As List(Of Point3d) = New List(Of Point3d)
        RefPnt = New Point3d
        MinVal = Double.MaxValue
        For Each chkPnt As Point3d In VerLst
            If chkPnt.X < MinVal Then
                MinVal = chkPnt.X
                RefPnt = chkPnt
            End If
        Next
        StpRes = False
        HulPts.Add(RefPnt)
        HulNdx = 0
        ' Before the first step, the previous point is a point 1 unit from the start at azimuth 0,
        ' which gives Angle3P a reference direction.
        PrvPnt = SupGenMath.PntPolar(HulPts.Item(HulPts.Count - 1), 0, 1)
        Do Until StpRes = True
            FndIdx = -1
            NexVal = 0
            MinVal = 360
            For Index As Integer = 0 To VerLst.Count - 1
                If SupGenMath.PntEqual(VerLst.Item(Index), HulPts.Item(HulPts.Count - 1), False, 0.00000001) = False _
                AndAlso SupGenMath.PntEqual(VerLst.Item(Index), PrvPnt, False, 0.00000001) = False Then
                    ' determine the angle between prev point, cur point, and point[idx]
                    RotAng = SupGenMath.Angle3P(HulPts.Item(HulPts.Count - 1), _
                        PrvPnt, VerLst.Item(Index), True)
                    If RotAng < MinVal Then
                        MinVal = RotAng
                        FndIdx = Index
                    End If
                End If
            Next
            If FndIdx > -1 Then 'Possibly their would be no hull(only three points)
                ' Finding the start again, within 1E-08, closes the hull without appending it a
                ' second time.
                If SupGenMath.PntEqual(VerLst.Item(FndIdx), HulPts.Item(0), True, 0.00000001) = False Then
                    PrvPnt = HulPts.Item(HulPts.Count - 1)
                    HulPts.Add(VerLst.Item(FndIdx))
                Else
                    StpRes = True
                End If
            Else
                StpRes = True
            End If
        Loop
        Return HulPts               ' return the ordered points of the convex hull
    End Function
    ''' <summary>
    ''' Finds the first point matching a Point2d in X and Y within 1E-08, ignoring Z; returns -1
    ''' when there is none.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IndexOf(ByVal ChkLst As List(Of Point3d), ByVal FndPnt As Point2d) As Integer
        Dim RtpVal As Long
        RtpVal = -1
        For CntVal As Integer = 0 To ChkLst.Count - 1
            Dim chkPnt As Point3d = ChkLst(CntVal)
            If SupGenDouble.FuzzEqual(chkPnt.X, FndPnt.X, 0.00000001) = True Then
                If SupGenDouble.FuzzEqual(ChkLst(CntVal).Y, FndPnt.Y, 0.00000001) = True Then
                    RtpVal = CntVal
                    Exit For
                End If
            End If
        Next
        Return CType(RtpVal, Integer)
    End Function
    ''' <summary>
    ''' Inserts InsPnt after the start vertex of the first segment it lies along. Its azimuth from
    ''' the segment start must match the segment's within 0.0001 degrees, and its plan distance from
    ''' that start must be shorter than the segment. The list is changed in place, and False means
    ''' nothing was inserted. Example on (0,0),(10,0): (4,0) goes in at index 1, while (12,0) is too
    ''' far.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function InsertOnline(ByRef ChkPts As List(Of Point3d), ByVal InsPnt As Point3d) As Boolean
        Dim RptVal As Boolean = False
        Dim PntCnt As Integer
        Dim LnAzi As Double
        Dim PtAzi As Double
        Dim SegDis As Double
        Dim SrcDis As Double
        For PntCnt = 0 To ChkPts.Count - 2
            LnAzi = SupGenMath.Azimuth(ChkPts(PntCnt + 0), ChkPts(PntCnt + 1))
            SegDis = SupGenMath.Distance(ChkPts(PntCnt + 0), ChkPts(PntCnt + 1), False)
            PtAzi = SupGenMath.Azimuth(ChkPts(PntCnt + 0), InsPnt)
            SrcDis = SupGenMath.Distance(ChkPts(PntCnt + 0), InsPnt, False)
            If SupGenDouble.FuzzEqual(LnAzi, PtAzi, 0.0001) And SrcDis < SegDis Then
                ChkPts.Insert(PntCnt + 1, InsPnt)
                RptVal = True
                Exit For
            End If
        Next
        Return RptVal
    End Function
    ''' <summary>
    ''' Picks the points extreme along the diagonals: largest -X-Y (lower left), X-Y (lower right),
    ''' -X+Y (upper left) and X+Y (upper right), with the earliest point winning ties. Example: for
    ''' (0,0),(10,0),(10,10),(0,10),(5,5) these are the four corners. An empty list throws.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function InteriorPts(ByVal PntLst As List(Of Point3d)) As List(Of Point3d)
        Dim MinSmX As Point3d = PntLst(0)
        Dim MinSmY As Point3d = PntLst(0)
        Dim MinLrX As Point3d = PntLst(0)
        Dim MinLrY As Point3d = PntLst(0)
        For PntIdx As Integer = 0 To PntLst.Count - 1
            Dim CurPnt As Point3d = PntLst(PntIdx)
            If -CurPnt.X - CurPnt.Y > -MinSmX.X - MinSmX.Y Then MinSmX = CurPnt
            If CurPnt.X - CurPnt.Y > MinLrX.X - MinLrX.Y Then MinLrX = CurPnt
            If -CurPnt.X + CurPnt.Y > -MinSmY.X + MinSmY.Y Then MinSmY = CurPnt
            If CurPnt.X + CurPnt.Y > MinLrY.X + MinLrY.Y Then MinLrY = CurPnt
        Next
        ' Returned as upper left, lower left, lower right, upper right, which walks the
        ' quadrilateral in ring order.
        Return (New List(Of Point3d)(New Point3d() {MinSmY, MinSmX, MinLrX, MinLrY}))
    End Function
    ''' <summary>
    ''' Axis-aligned box from the four diagonal extremes. MinX is the larger X of the two left
    ''' points, MinY the larger Y of the two lower points, MaxX the smaller X of the two right
    ''' points, and MaxY the smaller Y of the two upper points. Both corners have Z 0.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function InteriorExt(ByVal PntLst As List(Of Point3d)) As Extents3d
        Dim LstPts As List(Of Point3d)
        Dim MaxXPnt As Double
        Dim MinYPnt As Double
        Dim MaxYPnt As Double
        Dim MinXPnt As Double
        LstPts = InteriorPts(PntLst)
        ' Indices follow InteriorPts' order: 0 upper left, 1 lower left, 2 lower right, 3 upper
        ' right.
        MinXPnt = LstPts(1).X
        MinYPnt = LstPts(1).Y
        MaxXPnt = LstPts(2).X
        If MinYPnt < LstPts(2).Y Then MinYPnt = LstPts(2).Y
        If MaxXPnt > LstPts(3).X Then MaxXPnt = LstPts(3).X
        MaxYPnt = LstPts(3).Y
        If MinXPnt < LstPts(0).X Then MinXPnt = LstPts(0).X
        If MaxYPnt > LstPts(0).Y Then MaxYPnt = LstPts(0).Y
        Return (New Extents3d(New Point3d(MinXPnt, MinYPnt, 0.0), New Point3d(MaxXPnt, MaxYPnt, 0.0)))
    End Function
    ''' <summary>
    ''' Collects the intersections of the PriPnt-SecPnt segment with each consecutive pair of
    ''' ChkLst. It accepts SupGenMath.PntIntDirDir result codes 1, 3 and 4 and drops exact
    ''' duplicates. No wrap-around edge is tested, so callers close the list first, as Centroid
    ''' does.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Intersects(ByVal ChkLst As List(Of Point3d), ByVal PriPnt As Point3d, ByVal SecPnt As Point3d) As List(Of Point3d)
        'Intersects between lines 1,3,4 return points
        Dim IntPnt As Point3d
        IntPnt = New Point3d
        Dim RptLst As New List(Of Point3d)
        Dim TypNos As List(Of Integer)
        TypNos = New List(Of Integer)(New Integer() {1, 3, 4})
        Dim RelPos As Integer
        For Index As Integer = 0 To ChkLst.Count - 2
            RelPos = SupGenMath.PntIntDirDir(PriPnt, SecPnt, ChkLst(Index), ChkLst(Index + 1), IntPnt)
            If TypNos.Contains(RelPos) Then
                If RptLst.Contains(IntPnt) = False Then
                    RptLst.Add(IntPnt)
                End If
            End If
        Next
        Return RptLst
    End Function
    ''' <summary>
    ''' Closed when the last point equals the first within 1E-08. A single point counts as closed,
    ''' and an empty list throws.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsClosed(ByVal ChkLst As List(Of Point3d)) As Boolean
        Return SupGenMath.PntEqual(ChkLst(ChkLst.Count - 1), ChkLst(0), False, 0.00000001)
    End Function
    ''' <summary>
    ''' Lists of zero or one point are flat. With RndDec -1 every elevation must match the first
    ''' exactly; otherwise each elevation is compared after SupGenDouble.RoundTo with RndDec.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsFlat(ByVal ChkLst As List(Of Point3d), ByVal Optional RndDec As Integer = -1) As Boolean
        'Checks if all the elevations in the list match
        Dim BasElv As Double
        Dim ChkVal As Double
        Dim UseVar As Boolean
        Dim CurPnt As Point3d
        Dim FstPnt As Point3d
        UseVar = True
        If ChkLst.Count > 1 Then
            If RndDec = -1 Then
                FstPnt = ChkLst(0)
                BasElv = FstPnt.Z
                For Each CurPnt In ChkLst
                    If Math.Abs(CurPnt.Z - BasElv) > 0 Then
                        UseVar = False
                        Exit For
                    End If
                Next
            Else
                FstPnt = ChkLst(0)
                BasElv = SupGenDouble.RoundTo(FstPnt.Z, RndDec)
                For Each CurPnt In ChkLst
                    ChkVal = SupGenDouble.RoundTo(CurPnt.Z, RndDec)
                    If Math.Abs(ChkVal - BasElv) > 0 Then
                        UseVar = False
                        Exit For
                    End If
                Next
            End If
        End If
        Return UseVar
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Last(ByVal ChkLst As List(Of Point3d)) As Point3d
        Return ChkLst(ChkLst.Count - 1)
    End Function
    ''' <summary>
    ''' Sums consecutive segment lengths, in plan by default and sloped with SlpDis True. Example:
    ''' (0,0,0) to (3,4,12) measures 5 in plan and 13 sloped. Fewer than two points give 0, and no
    ''' closing segment is added.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Length(ByVal ChkLst As List(Of Point3d), ByVal Optional SlpDis As Boolean = False) As Double
        Dim RptVal As Double
        Dim PntDis As Double
        Dim CurPnt As Point3d
        RptVal = 0
        If ChkLst.Count > 1 Then
            For PntCnt As Integer = 0 To ChkLst.Count - 2
                CurPnt = ChkLst(PntCnt)
                PntDis = DistanceTo(CurPnt, ChkLst(PntCnt + 1), SlpDis)
                RptVal = RptVal + PntDis
            Next
        End If
        Return RptVal
    End Function
    ''' <summary>
    ''' Every point is offset by the same vector; Point3d.Add returns a new point.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Moved(ByVal PrcPts As List(Of Point3d), ByVal OfsVec As Vector3d) As List(Of Point3d)
        Dim NewLst As New List(Of Point3d)
        For Each CurPnt As Point3d In PrcPts
            NewLst.Add(CurPnt.Add(OfsVec))
        Next
        Return NewLst
    End Function
    ''' <summary>
    ''' Same as Closed with SetCls False at the fixed 1E-08 tolerance: a copy without its closing
    ''' duplicate.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Opened(ByVal ChkLst As List(Of Point3d)) As List(Of Point3d)
        Dim RptLst As List(Of Point3d)
        RptLst = New List(Of Point3d)(ChkLst.ToArray)
        If SupGenMath.PntEqual(RptLst(RptLst.Count - 1), RptLst(0), False, 0.00000001) Then
            RptLst.RemoveAt(RptLst.Count - 1)
        End If
        Return RptLst
    End Function
    ''' <summary>
    ''' Chains points by nearest neighbour. Starting from the first point, it moves whichever
    ''' remaining point lies closest in plan to either end of the chain, prepending or appending it.
    ''' The caller's list is emptied in the process, so pass a copy to keep it.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Ordered(ByRef ChkPts As List(Of Point3d)) As List(Of Point3d)
        'Not fully tested 
        Dim OrdNow As List(Of Point3d) = New List(Of Point3d)
        Dim FstPnt As Point3d
        Dim ChkPnt As Point3d
        Dim ChkDis As Double
        Dim FstDis As Double
        Dim LstDis As Double
        Dim LstIdx As Integer
        FstPnt = ChkPts(0)
        OrdNow.Add(FstPnt)
        ' Remove deletes the first equal point, which here is index 0.
        ChkPts.Remove(FstPnt)
        Do While ChkPts.Count > 0
            LstIdx = 0
            ChkPnt = New Point3d
            FstDis = Double.MaxValue
            For Each CurPnt As Point3d In ChkPts
                ChkDis = DistanceTo(CurPnt, OrdNow(0), False)
                LstDis = DistanceTo(CurPnt, OrdNow(OrdNow.Count - 1), False)
                ' A point equally close to both ends goes to the else branch and is appended.
                If ChkDis < LstDis Then
                    If ChkDis < FstDis Then
                        LstIdx = -1
                        ChkPnt = CurPnt
                        FstDis = ChkDis
                    End If
                Else
                    If LstDis < FstDis Then
                        LstIdx = 1
                        ChkPnt = CurPnt
                        FstDis = LstDis
                    End If
                End If
            Next
            If LstIdx = -1 Then
                OrdNow.Insert(0, ChkPnt)
            Else
                OrdNow.Add(ChkPnt)
            End If
            ChkPts.Remove(ChkPnt)
        Loop
        Return OrdNow
    End Function
    ''' <summary>
    ''' Removes exact duplicates by Point3d.Equals, found next to each other after sorting a copy
    ''' with Point3dByXY. When nothing is removed the caller's list is left as it is. Otherwise it
    ''' is replaced, in sorted order by default, or in original order keeping each first occurrence
    ''' when KepOrd is True.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub PurgeDups(ByRef ChkPts As List(Of Point3d), Optional ByVal KepOrd As Boolean = False)
        Dim LstPnt As Point3d
        Dim PurPts As List(Of Point3d)
        Dim FilPnts As List(Of Point3d)
        Dim OurPnts As List(Of Point3d)
        If ChkPts.Count > 1 Then
            OurPnts = New List(Of Point3d)(ChkPts)
            OurPnts.Sort(AddressOf Point3dByXY)
            PurPts = New List(Of Point3d)(New Point3d() {OurPnts(0)})
            LstPnt = PurPts(0)
            For Each CurPnt As Point3d In OurPnts
                If CurPnt.Equals(LstPnt) = False Then
                    PurPts.Add(CurPnt)
                    LstPnt = CurPnt
                End If
            Next
            If PurPts.Count < OurPnts.Count Then
                If KepOrd = True Then
                    ' Keeps each original point once, on its first appearance, if it survived the
                    ' purge.
                    FilPnts = New List(Of Point3d)(PurPts.Count)
                    For Each ChkPnt As Point3d In ChkPts
                        If PurPts.Contains(ChkPnt) AndAlso FilPnts.Contains(ChkPnt) = False Then
                            FilPnts.Add(ChkPnt)
                        End If
                    Next
                    ChkPts = FilPnts
                Else
                    ChkPts = PurPts
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Collapses runs of consecutive equal points to one without sorting. Example: A, A, B, A
    ''' becomes A, B, A. The first point is compared with itself, so it is not added twice.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub PurgeSequential(ByRef ChkPts As List(Of Point3d))
        Dim NewPts As List(Of Point3d)
        If ChkPts.Count > 1 Then
            NewPts = New List(Of Point3d)
            NewPts.Add(ChkPts(0))
            For Each CurPnt As Point3d In ChkPts
                If CurPnt.Equals(NewPts(NewPts.Count - 1)) = False Then
                    NewPts.Add(CurPnt)
                End If
            Next
            ChkPts = NewPts
        End If
    End Sub
    ''' <summary>
    ''' Drops points whose Z is exactly 0.0; for any non-empty input the caller's variable then
    ''' refers to a new list.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub PurgeZero(ByRef ChkPts As List(Of Point3d))
        Dim NewPts As List(Of Point3d)
        If ChkPts.Count > 0 Then
            NewPts = New List(Of Point3d)
            For Each CurPnt As Point3d In ChkPts
                If CurPnt.Z.Equals(0.0) = False Then
                    NewPts.Add(CurPnt)
                End If
            Next
            ChkPts = NewPts
        End If
    End Sub
    ''' <summary>
    ''' Drops interior vertices where the path continues straight on: the azimuth back to the
    ''' previous vertex, turned 180 degrees, must equal the azimuth to the next within 1E-08. The
    ''' first and last points, and any point in SavLst, are always kept. Neighbours are read from
    ''' the input list, so a whole collinear run goes in one pass. Example:
    ''' (0,0),(5,0),(10,0),(10,5) loses (5,0).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function RemoveInline(ByVal PntLst As List(Of Point3d), ByVal Optional SavLst As List(Of Point3d) = Nothing) As List(Of Point3d)
        Dim PntPrv As Double
        Dim PntCur As Double
        Dim PntNxt As Double
        Dim NewLst As New List(Of Point3d)
        For Curdex As Integer = 0 To PntLst.Count - 1
            If Curdex = 0 Or Curdex = PntLst.Count - 1 Then
                'always add first and last
                NewLst.Add(PntLst(Curdex))
            Else
                If SavLst IsNot Nothing AndAlso SavLst.Contains(PntLst(Curdex)) Then
                    'saved list contains vertex to be saved
                    NewLst.Add(PntLst(Curdex))
                Else
                    PntPrv = SupGenMath.Azimuth(PntLst(Curdex), PntLst(Curdex - 1))
                    PntNxt = SupGenMath.Azimuth(PntLst(Curdex), PntLst(Curdex + 1))
                    PntCur = SupGenMath.AzimuthNormal(SupGenDouble.Add(PntPrv, 180.0))
                    ' At a vertex where the path doubles back, both azimuths are equal rather than
                    ' opposite, so the vertex is kept.
                    If SupGenDouble.FuzzEqual(SupGenMath.AzimuthNormal(SupGenDouble.Add(PntPrv, 180.0)), PntNxt, 0.00000001) = False Then
                        NewLst.Add(PntLst(Curdex))
                    End If
                End If
            End If
        Next
        Return NewLst
    End Function
    ''' <summary>
    ''' Keeps points on or outside the box edges and drops those strictly inside.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function RemoveInside(ByVal PntLst As List(Of Point3d), ByVal UseExt As Extents3d) As List(Of Point3d)
        Dim NewLst As New List(Of Point3d)
        For Each CurPnt As Point3d In PntLst
            If CurPnt.X <= UseExt.MinPoint.X OrElse CurPnt.X >= UseExt.MaxPoint.X OrElse _
               CurPnt.Y <= UseExt.MinPoint.Y OrElse CurPnt.Y >= UseExt.MaxPoint.Y Then
                NewLst.Add(CurPnt)
            End If
        Next
        Return NewLst
    End Function
    ''' <summary>
    ''' Drops points inside the BndLst polygon. The bounding-box test skips the ray test for points
    ''' clearly outside, and points on a boundary vertex stay because Encloses rejects them.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function RemoveInside(ByVal PntLst As List(Of Point3d), ByVal BndLst As List(Of Point3d)) As List(Of Point3d)
        Dim RptLst As List(Of Point3d) = New List(Of Point3d)
        Dim UseExt As Extents3d = BndLst.Extents
        Dim BndPts As List(Of Point3d) = BndLst.Closed(True, 0.00000001)
        For Each VrtPt As Point3d In PntLst
            If VrtPt.X >= UseExt.MinPoint.X AndAlso VrtPt.X <= UseExt.MaxPoint.X Then
                If VrtPt.Y >= UseExt.MinPoint.Y AndAlso VrtPt.Y <= UseExt.MaxPoint.Y Then
                    If BndPts.Encloses(VrtPt) = True Then Continue For
                End If
            End If
            RptLst.Add(VrtPt)
        Next
        Return RptLst
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Reversed(ByVal PrcPts As List(Of Point3d)) As List(Of Point3d)
        Dim NewLst As List(Of Point3d) = New List(Of Point3d)(PrcPts.ToArray)
        NewLst.Reverse()
        Return NewLst
    End Function
    ''' <summary>
    ''' Rotates each point about BasPnt in plan by adding RotAng degrees to its azimuth from BasPnt
    ''' and walking the same plan distance again; each point keeps its own Z, which is passed to
    ''' SupGenMath.PntPolar.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Rotated(ByVal PrcPts As List(Of Point3d), ByVal BasPnt As Point3d, ByVal RotAng As Double) As List(Of Point3d)
        Dim NewLst As New List(Of Point3d)
        For Each CurPnt As Point3d In PrcPts
            Dim NewAng As Double = SupGenMath.Azimuth(BasPnt, CurPnt)
            Dim NewPnt As Point3d = SupGenMath.PntPolar(BasPnt, (NewAng + RotAng), BasPnt.DistanceTo(CurPnt, False), CurPnt.Z)
            NewLst.Add(NewPnt)
        Next
        Return NewLst
    End Function
    ''' <summary>
    ''' List form of Rounded, with the same rounding of each axis.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Rounded(ByVal PrcPts As List(Of Point3d), ByVal Optional NumDec As Integer = 2) As List(Of Point3d)
        Dim NewPts As List(Of Point3d)
        NewPts = New List(Of Point3d)
        For Each CurPnt As Point3d In PrcPts
            NewPts.Add(New Point3d(Math.Round(CurPnt.X, NumDec), Math.Round(CurPnt.Y, NumDec), Math.Round(CurPnt.Z, NumDec)))
        Next
        Return NewPts
    End Function
    ''' <summary>
    ''' Writes one X,Y,Z line per point in ASCII and overwrites any existing file; the numbers use
    ''' Double's default formatting.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub Save(ByRef PntLst As List(Of Point3d), ByVal FilNam As String)
        Using CurStr As New StreamWriter(FilNam, False, System.Text.Encoding.ASCII)
            For Each CurPnt As Point3d In PntLst
                CurStr.WriteLine("{0},{1},{2}", CurPnt.X, CurPnt.Y, CurPnt.Z)
            Next
            CurStr.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Point3d's own ScaleBy(factor, centre) is chosen over this module's ScaleBy extension because
    ''' instance methods take precedence. The centre is a default Point3d, the origin. Example:
    ''' factor 2 turns (1,2,3) into (2,4,6).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Scaled(ByVal PrcPts As List(Of Point3d), ByVal SclFac As Double) As List(Of Point3d)
        Dim NewLst As New List(Of Point3d)
        Dim UsePnt As Point3d = New Point3d()
        For Each CurPnt As Point3d In PrcPts
            NewLst.Add(CurPnt.ScaleBy(SclFac, UsePnt))
        Next
        Return NewLst
    End Function
    ''' <summary>
    ''' Same result as Flatten, with the new list's capacity preset; the caller's variable is
    ''' replaced.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetElevation(ByRef ChkPts As List(Of Point3d), ByVal SetVal As Double)
        Dim NewPts As New List(Of Point3d)(ChkPts.Count)
        Dim NelPnt As Point3d
        For Each CurPnt As Point3d In ChkPts
            NelPnt = New Point3d(CurPnt.X, CurPnt.Y, SetVal)
            NewPts.Add(NelPnt)
        Next
        ChkPts = NewPts
    End Sub
    ''' <summary>
    ''' Orders points by plan distance from NeaOrg, nearest first, by repeated minimum selection, so
    ''' the time grows with the square of the count. The caller's list is emptied and then replaced
    ''' by the new list; on equal distances the earlier point comes first.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SortByDist(ByRef OrgPts As List(Of Point3d), ByVal NeaOrg As Point3d)
        Dim OrgLst As List(Of Point3d) = New List(Of Point3d)
        Dim MinVal As Double
        Dim MinPnt As Point3d
        Dim ChkVal As Double
        Dim UsePnt As Point3d
        Do While OrgPts.Count > 0
            MinPnt = New Point3d()
            MinVal = Double.MaxValue
            For Each UsePnt In OrgPts
                ChkVal = SupExtPoint3d.DistanceTo(NeaOrg, UsePnt, False)
                If ChkVal < MinVal Then
                    MinPnt = UsePnt
                    MinVal = ChkVal
                End If
            Next
            OrgLst.Add(MinPnt)
            OrgPts.Remove(MinPnt)
        Loop
        OrgPts = OrgLst
    End Sub
    ''' <summary>
    ''' Exact Point3d.Equals test on the first point; an empty list gives False.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function StartsWith(ByVal PntLst As List(Of Point3d), ByVal ChkPnt As Point3d) As Boolean
        If PntLst.Count > 0 Then
            StartsWith = PntLst(0).Equals(ChkPnt) = True
        Else
            StartsWith = False
        End If
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function To2D(ByVal ChkLst As List(Of Point3d)) As List(Of Point2d)
        Dim RptLst As List(Of Point2d)
        RptLst = New List(Of Point2d)
        For Each CurPnt As Point3d In ChkLst
            RptLst.Add(New Point2d(CurPnt.X, CurPnt.Y))
        Next
        Return RptLst
    End Function
    ''' <summary>
    ''' Builds an entity from the points. When every elevation matches it is a lightweight Polyline
    ''' with straight segments and zero widths; otherwise it is a simple Polyline3d.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToPolyline(ByVal PntLst As List(Of Point3d)) As Entity
        Dim ClsFlg As Boolean = False
        ' The closing duplicate is removed from a copy of the list and becomes the Closed flag.
        ' The returned entity is not in any database, so the caller must append or dispose it. An
        ' empty list throws.
        If PntLst(PntLst.Count - 1).Equals(PntLst(0)) Then
            PntLst = New List(Of Point3d)(PntLst)
            PntLst.RemoveAt(PntLst.Count - 1)
            ClsFlg = True
        End If
        If IsFlat(PntLst) Then
            Dim NewPln As New Polyline(PntLst.Count)
            NewPln.SetDatabaseDefaults()
            For CurPnt As Integer = 0 To PntLst.Count - 1
                NewPln.AddVertexAt(CurPnt, PntLst(CurPnt).To2D, 0, 0, 0)
            Next
            ' A lightweight polyline stores one elevation, taken from the first point.
            NewPln.Elevation = PntLst(0).Z
            NewPln.Closed = ClsFlg
            Return NewPln
        Else
            Dim NewPln As New Polyline3d(Poly3dType.SimplePoly, PntLst.ToCollection, ClsFlg)
            NewPln.SetDatabaseDefaults()
            Return NewPln
        End If
    End Function
    ''' <summary>
    ''' Thins a path. After the first point, a point is kept when its direction from the last kept
    ''' point turns at least DefAng degrees from the last accepted direction and it is at least
    ''' MinDis away. Without that turn, it is kept when it is at least MaxDis away. The last point
    ''' is always kept, and the caller's list is replaced only if points were removed.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub Weed(ByRef PntLst As List(Of Point3d), ByVal DefAng As Double, _
                    ByVal MinDis As Double, ByVal MaxDis As Double)
        'if angle or distance much greater
        Dim ValLvl As Double
        Dim StrPnt As Point3d
        Dim WrkLst As List(Of Point3d) = New List(Of Point3d)
        Dim CurAzi As Double
        Dim CurDis As Double
        ' An empty list throws here.
        WrkLst.Add(PntLst(0))
        For LstDex As Long = 1 To PntLst.Count - 1
            CurAzi = SupGenMath.Azimuth(WrkLst(WrkLst.Count - 1), PntLst(LstDex))
            CurDis = WrkLst(WrkLst.Count - 1).DistanceTo(PntLst(LstDex), False)
            ' The turn is measured the short way round the circle. Example: azimuths 355 and 5
            ' differ by min(350, 10) = 10 degrees. The reference direction starts at 0.
            If Math.Min(Math.Abs(CurAzi - ValLvl), 360 - Math.Abs(CurAzi - ValLvl)) >= DefAng Then
                'Is far enough
                If CurDis >= MinDis Then
                    'And is far enough
                    StrPnt = PntLst(LstDex)
                    WrkLst.Add(StrPnt)
                    ValLvl = CurAzi
                End If
            Else
                If CurDis >= MaxDis Then
                    StrPnt = PntLst(LstDex)
                    WrkLst.Add(StrPnt)  ' If the new point is far enough from the last point added, add it
                    ValLvl = CurAzi
                End If
            End If
        Next
        ' If the last kept point is not already the final point, within 1E-08, the final point is
        ' added.
        If SupGenMath.PntEqual(WrkLst(WrkLst.Count - 1), PntLst(PntLst.Count - 1), True, 0.00000001) = False Then
            WrkLst.Add(PntLst(PntLst.Count - 1))
        End If
        If WrkLst.Count < PntLst.Count Then
            PntLst = WrkLst
        End If
    End Sub
    ''' <summary>
    ''' Reads the first three elements as X, Y and Z; a shorter array throws.
    ''' </summary>
    Public Function Array2Point(ByVal DblArr() As Double) As Point3d
        Return New Point3d(DblArr(0), _
                           DblArr(1), _
                           DblArr(2))
    End Function
    Public Function Point2Array(ByVal UsePnt As Point3d) As Double()
        Return New Double() {UsePnt.X, UsePnt.Y, UsePnt.Z}
    End Function
    ''' <summary>
    ''' Comparison for List.Sort ordering by X, then by Y, with Z ignored; PurgeDups sorts with it.
    ''' </summary>
    Public Function Point3dByXY(ByVal PntOne As Point3d, ByVal PntTwo As Point3d) As Integer
        'An example of a Point3d sorter to send with 
        'MyList.Sort(AddressOf SupExtPoint3d.Point3dByXY) 
        If PntOne.X = PntTwo.X AndAlso PntOne.Y = PntTwo.Y Then
            Return 0
        End If
        If PntOne.X < PntTwo.X Then
            Return -1
        End If
        ' X is the same so check Y
        If PntOne.X = PntTwo.X AndAlso PntOne.Y < PntTwo.Y Then
            Return -1
        End If
        Return 1
    End Function
    ''' <summary>
    ''' Same as Point3dByXY, with Y compared first.
    ''' </summary>
    Public Function Point3dByYX(ByVal PntOne As Point3d, ByVal PntTwo As Point3d) As Integer
        'An example of a Point3d sorter to send with
        'MyList.Sort(AddressOf SupExtPoint3d.Point3dByYX) 
        If PntOne.Y = PntTwo.Y AndAlso PntOne.X = PntTwo.X Then
            Return 0
        End If

        If PntOne.Y < PntTwo.Y Then
            Return -1
        End If

        ' Y is the same so check X
        If PntOne.Y = PntTwo.Y AndAlso PntOne.X < PntTwo.X Then
            Return -1
        End If

        Return 1
    End Function
    ''' <summary>
    ''' Orders by Z alone.
    ''' </summary>
    Public Function Point3dByZ(ByVal PntOne As Point3d, ByVal PntTwo As Point3d) As Integer
        'An example of a Point3d sorter to send with 
        'MyList.Sort(AddressOf SupExtPoint3d.Point3dByZ) 
        If PntOne.Z = PntTwo.Z Then
            Return 0
        End If
        If PntOne.Z < PntTwo.Z Then
            Return -1
        End If
        Return 1
    End Function
    ''' <summary>
    ''' Returns the index of ChkPnt in ChkPts, or -1, searching between BegPos and EndPos when they
    ''' are given. Without PreSrt it is a linear scan with a 1E-08 tolerance, with ConElv passed to
    ''' SupGenMath.PntEqual. With PreSrt the array must be sorted by X, ascending or descending: a
    ''' binary search finds a matching X, and then a linear scan covers the window still open.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function PntArrIndex(ByVal ChkPnt As Point3d, ByVal ChkPts() As Point3d, _
                                ByVal PreSrt As Boolean, ByVal ConElv As Boolean, _
                                ByVal Optional BegPos As Long = -1, ByVal Optional EndPos As Long = -1) As Long
        Dim RptPos As Long = -1
        Dim FstPos As Long
        Dim LstPos As Long
        Dim CurPos As Long
        Dim SrtFlg As Long
        '
        'FINDS AND RETURNS THE POSITION OF A POINT WITHIN A POINT ARRAY
        'RETURNS -1 IF THE POINT ISN'T FOUND WITHIN THE ARRAY
        '
        'Define the working area
        FstPos = LBound(ChkPts)
        LstPos = UBound(ChkPts)
        '
        'Change the working area if required
        If BegPos > -1 Then FstPos = BegPos
        If EndPos > -1 Then LstPos = EndPos
        ' Descending order is inferred from the X values at the two ends, which sets SrtFlg to -1.
        ' In the Xor below, True converts to -1, so the comparison Xor -1 is zero exactly when the
        ' comparison was True, which reverses the step direction for descending arrays. With
        ' SrtFlg 0 the comparison is used as it is.
        If PreSrt Then
            'Check if the array is in ascending order based on it's first and last items
            'Assume that the array is in either ascending order or descending order
            'Assume that the array is only sorted on the X value
            SrtFlg = IIf(ChkPts(FstPos).X > ChkPts(LstPos).X, -1, 0)
            RptPos = -1
            'Search the array using the binary search algorithm
            Do
                'Set the current search position half way between the start and stop point
                CurPos = (FstPos + LstPos) \ 2
                'Check if the search value is in this position
                If Math.Abs(ChkPts(CurPos).X - ChkPnt.X) < 0.00000001 Then
                    ' Several points can share the X, so the rest of the window is scanned with
                    ' the full point test.
                    RptPos = PntArrIndex(ChkPnt, ChkPts, False, ConElv, FstPos, LstPos)
                    Exit Do
                End If
                'Reassign the start or stop position depending on whether the search position is
                'smaller or larger than the search value.
                If (ChkPts(CurPos).X < ChkPnt.X) Xor SrtFlg Then
                    FstPos = CurPos + 1
                Else
                    LstPos = CurPos - 1
                End If
            Loop Until FstPos > LstPos
        Else
            For CurPos = FstPos To LstPos
                If SupGenMath.PntEqual(ChkPts(CurPos), ChkPnt, ConElv, 0.00000001) Then
                    RptPos = CurPos
                    Exit For
                End If
            Next CurPos
        End If
        PntArrIndex = RptPos
    End Function
    ''' <summary>
    ''' True when some segment of the path has both SecBeg and SecEnd on it according to
    ''' SupGenMath.PntIsOnLine with tolerance AngFuz; no closing segment is tested.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function PntCoincident(ByVal PthPts As List(Of Point3d), ByVal SecBeg As Point3d, _
                                  ByVal SecEnd As Point3d, Optional ByVal AngFuz As Double = 0.01) As Boolean
        Dim RptVal As Boolean
        RptVal = False
        For Index As Integer = 0 To PthPts.Count - 2
            'Both the first and second points are on the line
            'using a fuzzy matrix on the angle
            If SupGenMath.PntIsOnLine(PthPts(Index), PthPts(Index + 1), SecBeg, AngFuz) AndAlso _
                SupGenMath.PntIsOnLine(PthPts(Index), PthPts(Index + 1), SecEnd, AngFuz) Then
                RptVal = True
                Exit For
            End If
        Next
        Return RptVal
    End Function
    ''' <summary>
    ''' Elevation at ChkPnt by linear interpolation on plan distance from BegPnt, the same rule as
    ''' SetElevOnGrade. Example: BegPnt.Z 50 and EndPnt.Z 60 are 20 units apart; a ChkPnt 5 units
    ''' from BegPnt gives 52.5.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function PntElevOnLine(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal ChkPnt As Point3d) As Double
        Dim PtsDis As Double
        Dim LneDis As Double
        PtsDis = DistanceTo(BegPnt, ChkPnt, False)
        LneDis = DistanceTo(BegPnt, EndPnt, False)
        Return BegPnt.Z + (PtsDis / LneDis) * (EndPnt.Z - BegPnt.Z)
    End Function
    ''' <summary>
    ''' Intersects the BegPnt-EndPnt segment with each consecutive boundary segment and keeps hits
    ''' whose SupGenMath.PntIntDirDir code is in ValInt, which by default holds only 1. Each hit
    ''' gets a Z interpolated along the test segment. Results follow boundary order and, unlike
    ''' Intersects, are not deduplicated.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function PntIntersects(ByVal BndPts As List(Of Point3d), ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, Optional ByVal ValInt As List(Of Integer) = Nothing) As List(Of Point3d)
        Dim RptPts As List(Of Point3d) = New List(Of Point3d)
        Dim NxtPnt As Point3d
        Dim CurPnt As Point3d
        Dim IntPnt As Point3d
        Dim IntTyp As Integer
        Dim PtsDis As Double
        Dim LneDis As Double
        Dim OutEle As Double
        If ValInt Is Nothing Then
            ValInt = New List(Of Integer)(New Integer() {1})
        End If
        For Index As Integer = 0 To BndPts.Count - 2
            CurPnt = BndPts(Index + 0)
            NxtPnt = BndPts(Index + 1)
            IntPnt = New Point3d
            'Find the intersects between the current line segment and the test segment
            IntTyp = SupGenMath.PntIntDirDir(BegPnt, EndPnt, CurPnt, NxtPnt, IntPnt)

            If ValInt.Contains(IntTyp) Then
                PtsDis = SupGenMath.Distance(BegPnt, IntPnt, False)
                LneDis = SupGenMath.Distance(BegPnt, EndPnt, False)
                ' Example: BegPnt.Z 100 and EndPnt.Z 110 on a segment 50 long; a hit 20 units from
                ' BegPnt gets 104.
                OutEle = BegPnt.Z + (PtsDis / LneDis) * (EndPnt.Z - BegPnt.Z)
                RptPts.Add(New Point3d(IntPnt.X, IntPnt.Y, OutEle))
            End If
        Next
        Return RptPts
    End Function
    ''' <summary>
    ''' Parses text into points. The record separator is the first of tab, CR-LF or space found in
    ''' the text, and runs of it are collapsed. Each record holding a comma is split into X, Y and
    ''' an optional Z after SupExtStrings.StripAlpha, with Z defaulting to 0. Example: the text
    ''' 1,2,3 4,5 gives (1,2,3) and (4,5,0). Only the X,Y,Z field order is handled; any other FldOrd
    ''' returns an empty list.
    ''' </summary>
    Public Function PntParseStr(ByVal ChkStr As String, ByVal Optional FldOrd As String = "X,Y,Z") As List(Of Point3d)
        Dim RptLst As List(Of Point3d) = New List(Of Point3d)
        Dim ChrStr As String = ""
        Dim SrcLst As List(Of String)
        Dim SrcChr As List(Of String)
        Dim SrcPts As List(Of String)
        Dim PntX, PntY, PntZ As Double
        SrcChr = New List(Of String)(New String() {vbTab, vbCrLf, " "})
        For Each CurChr As String In SrcChr
            If ChkStr.Contains(CurChr) Then
                ChrStr = CurChr
                Exit For
            End If
        Next
        If SupExtStrings.IsValid(ChrStr) Then
            Do While ChkStr.Contains(ChrStr + ChrStr)
                ChkStr = ChkStr.Replace(ChrStr + ChrStr, ChrStr)
            Loop
            SrcLst = New List(Of String)(ChkStr.Split(CChar(ChrStr)))
            For Each LinStr As String In SrcLst
                If LinStr.Contains(",") Then
                    SrcPts = New List(Of String)(LinStr.Split(","c))
                    Select Case FldOrd
                        Case "X,Y,Z"
                            'Note: in figuring out these numbers Alpha values were removed
                            PntX = SupExtStrings.ToDouble(SupExtStrings.StripAlpha(SrcPts(0)))
                            PntY = SupExtStrings.ToDouble(SupExtStrings.StripAlpha(SrcPts(1)))
                            PntZ = 0
                            If SrcPts.Count > 2 Then
                                PntZ = SupExtStrings.ToDouble(SupExtStrings.StripAlpha(SrcPts(2)))
                            End If
                            RptLst.Add(New Point3d(PntX, PntY, PntZ))
                    End Select
                End If
            Next
        End If
        Return RptLst
    End Function
    ''' <summary>
    ''' Pseudo-angle of the direction from (x1,y1) to (x2,y2). The value dy / (|dx| + |dy|) is
    ''' folded into quadrants to give a number in [0,4) that rises with the true angle
    ''' counter-clockwise from +X. It is scaled by 90 so it runs like degrees without trigonometry.
    ''' Coincident points return 3600, above any real direction.
    ''' </summary>
    Private Function HullAngle(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double 'Duplicated
        Dim RptVal As Double
        Dim ChgXVl As Double
        Dim ChgYVl As Double
        ChgXVl = x2 - x1
        ChgYVl = y2 - y1
        RptVal = 0
        If Math.Abs(ChgXVl) + Math.Abs(ChgYVl) = 0 Then
            'degen case
            RptVal = 40
        Else
            ' Examples: dx 1, dy 1 gives 0.5, or 45; dx -1, dy 1 gives 2 - 0.5 = 1.5, or 135; dx
            ' 0, dy -1 gives 4 - 1 = 3, or 270.
            RptVal = ChgYVl / (Math.Abs(ChgXVl) + Math.Abs(ChgYVl))
        End If
        If ChgXVl < 0 Then
            RptVal = 2 - RptVal
        ElseIf ChgYVl < 0 Then
            RptVal = 4 + RptVal
        End If
        Return RptVal * 90
    End Function
End Module

Imports GenDouble = ToolPac.SupGenDouble
Imports GenConvert = ToolPac.SupGenConvert
Imports GenTypeDef = ToolPac.SupGenTypeDef
Imports GenExtPoint3d = ToolPac.SupExtPoint3d
Imports GenMath = ToolPac.SupGenMath


Public Class DsCurve 'the one with a RF (subtle)
    Implements System.IDisposable

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private Disposed As Boolean = False

    Protected Overridable Overloads Sub Dispose(ByVal Disposing As Boolean)
        If Not Me.Disposed Then
            If Disposing Then

            End If


        End If
        Me.Disposed = True
    End Sub
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal Disposing As Boolean) above.
        Dispose(True)
        System.GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Every value starts at -1, or 0 for BulFac, to mean "not known yet"; SolveGeneral fills
    ''' only values still below zero, so anything set before the call is kept as given.
    ''' </summary>
    Private Sub InitVars()
        ArcCot = -1
        ArcLen = -1
        BegAzi = -1
        BegCen = -1
        CenEnd = -1
        BulFac = 0
        ChdAzi = -1
        ChdDis = -1
        ClkWis = False
        CrvSol = False
        DegCrv = -1
        EndAzi = -1
        ExtDis = -1
        IntAng = -1
        MidOrd = -1
        PtsSol = False
        SecAre = -1
        SegAre = -1
        Radius = -1
        TanLen = -1
        TotDeg = -1
    End Sub
    Public Sub New()
        '-----------------------'
        InitVars()
    End Sub

    Public Sub New(ChdBeg As PointXYZ, ChdEnd As PointXYZ, UseBul As Double)
        '-----------------------'
        InitVars()
        'asume all is in the XY plane with Z = 0 and the points are already set in the calling sub
        'the first option is used when looking at a chd and a bulge
        BegPnt = ChdBeg
        EndPnt = ChdEnd
        BulFac = UseBul
        ChdDis = DistanceX(BegPnt, EndPnt, False)
        ' A zero bulge is a straight segment, so nothing is solved and CrvSol and PtsSol stay
        ' False.
        If BulFac <> 0 Then
            ' Included angle is four times the arctangent of the bulge, and radius is half the
            ' chord over the sine of half that angle: bulge 1 with chord 10 gives pi (a half
            ' circle) and radius 5.
            IntAng = Math.Atan(Math.Abs(BulFac)) * 4
            Radius = Math.Abs(ChdDis / 2 / Math.Sin(Math.Atan(Math.Abs(BulFac)) * 2))
            SolveGeneral()  'to determine the initial properties
            SolvePoints()
        End If
    End Sub

    Public Sub New(ChdBeg As PointXYZ, CrvPnt As PointXYZ, ChdEnd As PointXYZ)
        '-----------------------'
        InitVars()
        'asume all is in the XY plane with Z = 0 and the points are already set in the calling sub
        'this variation uses a start a curve on each side of the point (or an end and another curve for a grand total of three curves) if the center point
        'cannot be determined from the single curve approach
        Dim IntSec As Integer
        Dim BeBi, BeAp, CeBi, CeAp, BeB1, CeB1 As PointXYZ
        BegPnt = ChdBeg
        EndPnt = ChdEnd
        BeB1 = PntPolarX(BegPnt, AzimuthX(BegPnt, CrvPnt), (DistanceX(BegPnt, CrvPnt, False)) / 2)
        CeB1 = PntPolarX(CrvPnt, AzimuthX(CrvPnt, EndPnt), (DistanceX(CrvPnt, EndPnt, False)) / 2)
        ' The centre lies on the perpendicular bisector of each chord; the 5 unit offset only
        ' sets a direction for the intersection.
        BeBi = PntPolarX(BeB1, AzimuthX(BegPnt, CrvPnt) + 90, 5)
        BeAp = PntPolarX(BeB1, AzimuthX(BegPnt, CrvPnt) + 270, 5)
        CeBi = PntPolarX(CeB1, AzimuthX(CrvPnt, EndPnt) + 90, 5)
        CeAp = PntPolarX(CeB1, AzimuthX(CrvPnt, EndPnt) + 270, 5)
        IntSec = PntIntDirDirX(BeB1, BeAp, CeB1, CeAp, CenPnt) 'will find if on convex side
        If IntSec = 0 Then IntSec = PntIntDirDirX(BeB1, BeBi, CeB1, CeBi, CenPnt) 'will find if on concave side
        ' If neither bisector pair meets, as with three points in a line, the curve is left
        ' unsolved.
        If IntSec > 0 Then
            CenPnt.Z = 0
            ClkWis = ClockwiseX({BegPnt, CrvPnt, EndPnt})
            IntAng = Deg2Rad(Angle3P(XYZ2P3D(CenPnt), XYZ2P3D(BegPnt), XYZ2P3D(EndPnt), ClkWis))
            ' Averaging both radii spreads any rounding in the centre evenly over the two
            ' ends.
            Radius = (DistanceX(CenPnt, BegPnt, False) + DistanceX(CenPnt, EndPnt, False)) / 2
            SolveGeneral()  'to determine the initial properties
            If ClkWis = True Then BulFac = -BulFac : ArcCot = -ArcCot 'if clockwise reverse the bulge and cotangent values from solvegeneral
            SolvePoints()
        End If
    End Sub

    ''' <summary>
    ''' Only sizes are solved here; no points are set and SolvePoints is not called, so
    ''' SolveAlong returns an empty list. Degree inputs are turned to radians. An unknown code
    ''' leaves every value unset.
    ''' </summary>
    Public Sub New(PrcMth As String, PrmOne As Double, PrmTwo As Double)
        '-----------------------'
        InitVars()
        'asume all is in the XY plane with Z = 0 and the points are already set in the calling sub
        'the curve is placed so it goes off at the beginning point (0,0,0) with 0 rotation
        Select Case PrcMth
            Case "BC"
                BulFac = PrmOne
                ChdDis = PrmTwo
                If BulFac <> 0 Then
                    IntAng = Math.Atan(Math.Abs(BulFac)) * 4
                    Radius = Math.Abs(ChdDis / 2 / Math.Sin(Math.Atan(Math.Abs(BulFac)) * 2))
                    SolveGeneral()  'to determine the initial properties
                End If
            Case "CD"
                ChdDis = PrmOne
                IntAng = Deg2Rad(PrmTwo)
                ' Chord 10 with 60 degrees gives radius 10 / (2 x 0.5) = 10.
                Radius = ChdDis / (2 * Math.Sin(IntAng / 2))
                SolveGeneral()  'to determine the initial properties
            Case "CR"
                ChdDis = PrmOne
                Radius = PrmTwo
                ' The chord must not exceed twice the radius, and only the arc of 180 degrees
                ' or less comes out: chord 10, radius 10 gives 60 degrees.
                ArcLen = (2 * Radius) * (ArcSin(ChdDis / (2 * Radius)))
                IntAng = ArcLen / Radius
                SolveGeneral()  'to determine the initial properties
            Case "DR"
                IntAng = Deg2Rad(PrmOne)
                Radius = PrmTwo
                SolveGeneral()  'to determine the initial properties
            Case "DL"
                IntAng = Deg2Rad(PrmOne)
                ArcLen = PrmTwo
                Radius = ArcLen / IntAng
                SolveGeneral()  'to determine the initial properties
            Case "DT"
                IntAng = Deg2Rad(PrmOne)
                TanLen = PrmTwo
                ' Radius is the tangent over tan of half the angle: 90 degrees with tangent 10
                ' gives radius 10.
                Radius = TanLen / (Math.Sin(IntAng / 2) / Math.Cos(IntAng / 2))
                SolveGeneral()  'to determine the initial properties
            Case "LR"
                ArcLen = PrmOne
                Radius = PrmTwo
                IntAng = ArcLen / Radius
                SolveGeneral()  'to determine the initial properties
            Case "RT"
                Radius = PrmOne
                TanLen = PrmTwo
                IntAng = 2 * Math.Atan(TanLen / Radius)
                SolveGeneral()  'to determine the initial properties
        End Select
    End Sub

    Public Sub New(ArcObj As DsArcX)
        '-----------------------'
        InitVars()
        'pass a real arc object to this option
        BegPnt = ArcObj.BegPnt
        EndPnt = ArcObj.EndPnt
        CenPnt = ArcObj.CenPnt
        ClkWis = ArcObj.ClkWis
        Radius = ArcObj.Radius
        IntAng = Deg2Rad(Angle3P(XYZ2P3D(CenPnt), XYZ2P3D(BegPnt), XYZ2P3D(EndPnt), ClkWis))
        SolveGeneral()  'to determine the initial properties
        If ClkWis = True Then BulFac = -BulFac : ArcCot = -ArcCot 'if clockwise reverse the bulge and cotangent values from solvegeneral
        SolvePoints()
    End Sub

#Region "Public Properties"
    Public BulFac As Double
    Public CrvSol As Boolean
    Public ArcCot As Double
    Public ArcLen As Double
    Public ArcMid As PointXYZ
    Public BegAzi As Double
    Public BegPnt As PointXYZ
    Public BegCen As Double
    Public CenEnd As Double
    Public CenPnt As PointXYZ
    Public ChdAzi As Double
    Public ChdDis As Double
    Public ChdMid As PointXYZ
    Public ClkWis As Boolean
    Public CrvDir As Double
    Public DegCrv As Double
    Public ExtDis As Double
    Public EndAzi As Double
    Public EndPnt As PointXYZ
    Public IntAng As Double
    Public IntPnt As PointXYZ
    Public MidOrd As Double
    Public PtsSol As Boolean
    Public Radius As Double
    Public SecAre As Double 'sector area (the pizza piece)
    Public SegAre As Double 'sector minus triangle area
    Public TanLen As Double
    Public TotDeg As Double

#End Region

#Region "Public Methods"
    Public Function SolveAlong(DesMio As Double) As List(Of PointXYZ)
        '-----------------------'
        Dim PntLst As New List(Of PointXYZ)
        If PtsSol = True Then
            Dim CrvDel, CurDir As Double
            CrvDel = Rad2Deg(2 * ArcCosine((Radius - DesMio) / Radius))
            If ClkWis = True Then
                ' Azimuths are unwrapped by 360 so the loop runs one way; this changes the
                ' public EndAzi field.
                If EndAzi < BegAzi Then EndAzi = EndAzi + 360
            Else
                If EndAzi > BegAzi Then EndAzi = EndAzi - 360
                CrvDel = -(CrvDel)
            End If
            ' The start point itself is not listed; the end point is listed only if a step
            ' lands on it.
            CurDir = BegAzi + CrvDel
            For Azm As Double = CurDir To EndAzi Step CrvDel
                PntLst.Add(PntPolarX(CenPnt, Azm, Radius))
            Next
        End If
        Return PntLst
    End Function
    Public Sub SolveGeneral()
        '---------------------------'
        'asumes the enough data has been passed to the sub to find the rest
        If BulFac = 0 Then BulFac = Math.Tan(IntAng / 4)
        If IntAng < 0 Then IntAng = Math.Atan(Math.Abs(BulFac)) * 4
        If ArcLen < 0 Then ArcLen = IntAng * Radius 'length of the arc
        If ChdDis < 0 Then ChdDis = 2 * Radius * Math.Sin(IntAng / 2) 'length of the chord
        If TanLen < 0 Then TanLen = Math.Abs(Math.Sin(IntAng / 2) / Math.Cos(IntAng / 2) * Radius) 'tangent from the beginning of the curve to intersection point
        If MidOrd < 0 Then MidOrd = Radius * (1 - Math.Cos(IntAng / 2)) 'radial distance from the midpoint of the arc to the midpoint of the chord
        If ExtDis < 0 Then
            ' At exactly a half circle the cosine of half the angle is zero, so the external
            ' distance is set to 0 instead of dividing.
            If FuzzEqual(IntAng, Math.PI, 0.00000001) Then
                ExtDis = 0
            Else
                ExtDis = Radius * ((1 / Math.Cos(IntAng / 2)) - 1) 'distance from the intersection point to the midpoint of the arc
            End If
        End If
        ' Bulge 0.5 gives (2 - 0.5) / 2 = 0.75; bulge 1 gives 0.
        If ArcCot < 0 Then ArcCot = ((1 / BulFac) - BulFac) * 0.5 'cotangent of the arc which will be negative if the bulge factor is negative
        If TotDeg < 0 Then TotDeg = Rad2Deg(IntAng)
        ' The areas are always recomputed, unlike the values above.
        SecAre = Math.Abs(Radius * Radius * IntAng / 2) 'sector area
        SegAre = Math.Abs(Radius * Radius * (IntAng - Math.Sin(IntAng)) / 2) 'sector segment area minus the open triangle
        ' Angle held by a 100 unit arc: radius 100 gives 57.2958 degrees.
        DegCrv = Rad2Deg(100 / Radius)
        CrvSol = True
    End Sub

    Public Sub SolvePoints()
        'asumes the enough but more posibly the 3 basic points have been passed to the sub to find the rest
        ChdAzi = AzimuthX(BegPnt, EndPnt)
        ' The chord is recomputed from the points, overriding any value given.
        ChdDis = DistanceX(BegPnt, EndPnt, False)
        ChdMid = P3D2XYZ(GenExtPoint3d.HalfWayTo(XYZ2P3D(BegPnt), XYZ2P3D(EndPnt)))
        If BulFac > 0 Then
            ' Radius less middle ordinate is R cos(half angle), which turns negative past 180
            ' degrees and puts the centre across the chord: 240 degrees, radius 10 gives -5.
            CenPnt = PntPolarX(ChdMid, AzimuthX(BegPnt, EndPnt) + 270, Radius - MidOrd)
        Else
            CenPnt = PntPolarX(ChdMid, AzimuthX(BegPnt, EndPnt) + 90, Radius - MidOrd)
        End If
        ' Past 180 degrees the arc midpoint is on the far side of the centre, so the direction
        ' flips.
        If Math.Abs(IntAng - Math.PI) <= 10 ^ -8 Then
            CrvDir = ChdAzi + If(BulFac > 0, 90, 270)
        ElseIf IntAng <= Math.PI Then
            CrvDir = AzimuthX(CenPnt, ChdMid)
        Else
            CrvDir = AzimuthX(ChdMid, CenPnt)
        End If
        ArcMid = PntPolarX(CenPnt, CrvDir, Radius)
        IntPnt = PntPolarX(CenPnt, CrvDir, ExtDis + Radius)
        BegAzi = AzimuthX(CenPnt, BegPnt)
        EndAzi = AzimuthX(CenPnt, EndPnt)
        BegCen = AzimuthX(BegPnt, CenPnt)
        CenEnd = AzimuthX(CenPnt, EndPnt)
        ' The turning direction is rebuilt from the arc midpoint, replacing any value set
        ' earlier.
        ClkWis = ClockwiseX({BegPnt, ArcMid, EndPnt})
        PtsSol = True
    End Sub
#End Region
End Class

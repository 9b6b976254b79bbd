Imports ToolPac.SupExtPoint3d
Imports ToolPac.SupGenConvert
Imports ToolPac.SupGenDouble
Imports ToolPac.SupGenMath
Imports ToolPac.GenTypeDef
Imports ToolPac.GenMath

Public Class DsCurve
    Implements IDisposable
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
    Public SecAre As Double
    Public SegAre As Double
    Public TanLen As Double
    Public TotDeg As Double

    '''<summary>Reinitialize all public variables and attributes</summary>
    Private Sub InitVars()
        ' Minus one marks a value as not yet known. SolveGeneral fills only the values that
        ' are still negative, so values a constructor sets first are kept.
        ArcCot = -1
        ArcLen = -1
        BegAzi = -1
        BegCen = -1
        CenEnd = -1
        ' Zero here means no bulge given. SolveGeneral then derives it from IntAng.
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
    End Sub 'InitVars

    '''<summary>Default constructor: Initialize variables</summary>
    Public Sub New()
        InitVars()
    End Sub 'New

    '''<summary>Solve a curve stretching a segment from two points</summary>
    '''<param name="ChdBeg">: beginning of chord</param>
    '''<param name="ChdEnd">ending of cord</param>
    '''<param name="UseBul">bulfac to be used</param>
    Public Sub New(ByVal ChdBeg As PointXYZ, ByVal ChdEnd As PointXYZ, ByVal UseBul As Double)
        InitVars()
        BegPnt = ChdBeg
        EndPnt = ChdEnd
        BulFac = UseBul
        ChdDis = DistanceX(BegPnt, EndPnt, False)
        ' A zero bulge is a straight segment, so nothing is solved and CrvSol stays False.
        If BulFac Then
            ' The bulge is tan(IntAng/4). A bulge of 1 gives atan(1)*4 = pi, a semicircle, and
            ' a 10-unit chord then gives radius 10/2/sin(pi/2) = 5.
            IntAng = System.Math.Atan(System.Math.Abs(BulFac)) * 4
            Radius = System.Math.Abs(ChdDis / 2 / System.Math.Sin(System.Math.Atan(System.Math.Abs(BulFac)) * 2))
            SolveGeneral()
            SolvePoints()
        End If
    End Sub 'New

    '''<summary>Solve a curve from two points along. Average Excessive</summary>
    '''<param name="ChdBeg">PntIn of chord begining</param>
    '''<param name="CrvPnt">intermediate point in curve</param>
    '''<param name="ChdEnd">PntIn of chord ending</param>
    Public Sub New(ByVal ChdBeg As PointXYZ, ByVal CrvPnt As PointXYZ, ByVal ChdEnd As PointXYZ)
        InitVars()
        BegPnt = ChdBeg
        EndPnt = ChdEnd
        Dim MidBeg As PointXYZ = PntPolarX(BegPnt, AzimuthX(BegPnt, CrvPnt), DistanceX(BegPnt, CrvPnt, False) / 2)
        Dim MidEnd As PointXYZ = PntPolarX(CrvPnt, AzimuthX(CrvPnt, EndPnt), DistanceX(CrvPnt, EndPnt, False) / 2)
        Dim Start1, End1, Start2, End2 As PointXYZ
        ' Each pair of points lies on the perpendicular bisector of one chord. The length of 5
        ' only gives the direction line its extent.
        Start1 = PntPolarX(MidBeg, AzimuthX(BegPnt, CrvPnt) + 90, 5)
        End1 = PntPolarX(MidBeg, AzimuthX(BegPnt, CrvPnt) + 270, 5)
        Start2 = PntPolarX(MidEnd, AzimuthX(CrvPnt, EndPnt) + 90, 5)
        End2 = PntPolarX(MidEnd, AzimuthX(CrvPnt, EndPnt) + 270, 5)
        ' The center lies where the two bisectors cross. If the first pair of ends gives no
        ' result, the opposite ends are tried.
        Dim Qualify As Integer = PntIntDirDirX(MidBeg, End1, MidEnd, End2, CenPnt)
        If Qualify = False Then
            Qualify = PntIntDirDirX(MidBeg, Start1, MidEnd, Start2, CenPnt)
        End If
        If Qualify > 0 Then
            ' The center is kept in plan at Z = 0.
            CenPnt.Z = 0
            ClkWis = ClockwiseX({BegPnt, CrvPnt, EndPnt})
            IntAng = Deg2Rad(Angle3P(XYZ2P3D(CenPnt), XYZ2P3D(BegPnt), XYZ2P3D(EndPnt), ClkWis))
            ' Averaging the two distances absorbs a small mismatch between them.
            Radius = (DistanceX(CenPnt, BegPnt, False) + DistanceX(CenPnt, EndPnt, False)) / 2
            SolveGeneral()
            ' Clockwise arcs carry a negative bulge, and SolvePoints uses that sign to choose
            ' the side of the chord for the center.
            If ClkWis Then BulFac = -BulFac
            SolvePoints()
        End If
    End Sub 'New

    '''<summary>Check instructions on the comments inside for each element on the CrvPrms structure</summary>
    '''<param name="PrcMth">: four leters combination for each specific processes</param>
    '''<param name="PrmOne">: first parameter needed</param>
    '''<param name="PrmTwo">: second parameter needed</param>
    Public Sub New(ByVal PrcMth As String, ByVal PrmOne As Double, ByVal PrmTwo As Double)
        InitVars()
        Select Case PrcMth
            Case "BC"
                'Solve Curve from Bulfac and Chord Distance
                BulFac = PrmOne
                ChdDis = PrmTwo
                If BulFac Then
                    IntAng = System.Math.Atan(System.Math.Abs(BulFac)) * 4
                    Radius = System.Math.Abs(ChdDis / 2 / System.Math.Sin(System.Math.Atan(System.Math.Abs(BulFac)) * 2))
                    SolveGeneral()
                End If
            Case "CD"
                'Solve Curve from Chord Distance and Central Angle
                ChdDis = PrmOne
                IntAng = Deg2Rad(PrmTwo)
                ' A 10-unit chord with a 60 degree angle gives 10 / (2 * 0.5) = 10.
                Radius = ChdDis / (2 * System.Math.Sin(IntAng / 2))
                SolveGeneral()
            Case "CR"
                'Solve Curve from Chord Distance and Radius
                ChdDis = PrmOne
                Radius = PrmTwo
                ' ChdDis must not exceed twice the Radius.
                ArcLen = 2 * Radius * ArcSin(ChdDis / (2 * Radius))
                IntAng = ArcLen / Radius
                SolveGeneral()
            Case "DR"
                'Solve Curve from angle and radius
                IntAng = Deg2Rad(PrmOne)
                Radius = PrmTwo
                SolveGeneral()
            Case "DL"
                'Solve Curve from central angle and arclen
                IntAng = Deg2Rad(PrmOne)
                ArcLen = PrmTwo
                Radius = ArcLen / IntAng
                SolveGeneral()
            Case "DT"
                'Solve Curve from Angle and Tangent Distance
                IntAng = Deg2Rad(PrmOne)
                TanLen = PrmTwo
                Radius = TanLen / (System.Math.Sin(IntAng / 2) / System.Math.Cos(IntAng / 2))
                SolveGeneral()
            Case "LR"
                'solve curve from arclen and radius
                ArcLen = PrmOne
                Radius = PrmTwo
                IntAng = ArcLen / Radius
                SolveGeneral()
            Case "RT"
                'solve curve from radius and tangent
                Radius = PrmOne
                TanLen = PrmTwo
                ' The tangent is R * tan(IntAng/2), so radius 100 with tangent 100 gives 90
                ' degrees.
                IntAng = 2 * System.Math.Atan(TanLen / Radius)
                SolveGeneral()
        End Select
    End Sub 'New

    Public Sub New(ByVal ArcObj As DsArcX)
        InitVars()
        BegPnt = ArcObj.BegPnt
        EndPnt = ArcObj.EndPnt
        CenPnt = ArcObj.CenPnt
        ClkWis = ArcObj.ClkWis
        Radius = ArcObj.Radius
        IntAng = Deg2Rad(Angle3P(XYZ2P3D(CenPnt), XYZ2P3D(BegPnt), XYZ2P3D(EndPnt), ClkWis))
        SolveGeneral()
        If ClkWis Then BulFac = -BulFac
        SolvePoints()
    End Sub 'New

    '''<summary>Calculate points along the arc each "increment"</summary>
    '''<param name="DesMio">Desired increment</param>
    Public Function SolveAlong(DesMio As Double) As List(Of PointXYZ)
        Dim Rsp As New List(Of PointXYZ)
        ' Only arcs built from points or an arc object have PtsSol set. The others return an
        ' empty list.
        If PtsSol Then
            Dim AuxCrv As Double = Rad2Deg(2 * ArcCosine((Radius - DesMio) / Radius))
            If ClkWis Then ' Clockwise Curve
                If EndAzi < BegAzi Then EndAzi += 360
            Else
                If EndAzi > BegAzi Then EndAzi -= 360
                AuxCrv = -AuxCrv
            End If
            Dim AuxAzi As Double = BegAzi + AuxCrv
            ' The first point is one step past BegPnt. EndPnt is included only if it falls
            ' exactly on a step.
            For CurAzi As Double = AuxAzi To EndAzi Step AuxCrv
                Rsp.Add(PntPolarX(CenPnt, CurAzi, Radius))
            Next
        End If
        Return Rsp
    End Function 'SolveAlong

    '''<summary>Solve all general parameter values</summary>
    Public Sub SolveGeneral()
        ' A bulge given by the caller is kept, and its sign is kept with it.
        If BulFac = 0 Then BulFac = System.Math.Tan(IntAng / 4)
        If IntAng < 0 Then IntAng = System.Math.Atan(System.Math.Abs(BulFac)) * 4
        If ArcLen < 0 Then ArcLen = IntAng * Radius
        If ChdDis < 0 Then ChdDis = 2 * Radius * System.Math.Sin(IntAng / 2)
        ' For angles above pi the tangent of IntAng/2 is negative, so the length is kept
        ' positive.
        If TanLen < 0 Then TanLen = System.Math.Abs(System.Math.Sin(IntAng / 2) / System.Math.Cos(IntAng / 2) * Radius)
        If MidOrd < 0 Then MidOrd = Radius * (1 - System.Math.Cos(IntAng / 2))
        If ExtDis < 0 Then
            ' At a half circle cos(IntAng/2) is zero, so the external distance is set to 0
            ' rather than dividing.
            If FuzzEqual(IntAng, System.Math.PI, 0.00000001) Then
                ExtDis = 0
            Else
                ExtDis = Radius * (1 / System.Math.Cos(IntAng / 2) - 1)
            End If
        End If
        If ArcCot < 0 Then ArcCot = (1 / BulFac - BulFac) * 0.5
        If TotDeg < 0 Then TotDeg = Rad2Deg(IntAng)
        SecAre = System.Math.Abs(Radius * Radius * IntAng / 2)
        SegAre = System.Math.Abs(Radius * Radius * (IntAng - System.Math.Sin(IntAng)) / 2)
        ' Degree of curve is the angle subtended by a 100-unit arc. Radius 1000 gives 0.1 rad,
        ' about 5.73 degrees.
        DegCrv = Rad2Deg(100 / Radius)
        CrvSol = True
    End Sub 'SolveGeneral

    '''<summary>Solve curve points</summary>
    Public Sub SolvePoints()
        ChdAzi = AzimuthX(BegPnt, EndPnt)
        ' The chord is recomputed from the points and replaces any earlier value.
        ChdDis = DistanceX(BegPnt, EndPnt, False)
        ChdMid = P3D2XYZ(XYZ2P3D(BegPnt).HalfWayTo(XYZ2P3D(EndPnt)))
        If BulFac > 0 Then
            ' Radius - MidOrd is the center's distance from the chord midpoint. Above pi,
            ' MidOrd exceeds Radius, so the distance turns negative and moves the center to
            ' the bulge side.
            CenPnt = PntPolarX(ChdMid, AzimuthX(BegPnt, EndPnt) + 270, Radius - MidOrd)
        Else
            CenPnt = PntPolarX(ChdMid, AzimuthX(BegPnt, EndPnt) + 90, Radius - MidOrd)
        End If
        ' Past a half circle the arc midpoint lies beyond the center as seen from the chord,
        ' so the direction is reversed.
        If IntAng <= System.Math.PI Then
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
        ' The direction is taken again from the solved geometry.
        ClkWis = ClockwiseX({BegPnt, ArcMid, EndPnt})
        PtsSol = True
    End Sub 'SolvePoints


#Region "IDisposable Impamentation"
    ' To detect redundant calls
    Private Disposed As Boolean = False

    '''<summary>Dispose</summary>
    Protected Overridable Sub Dispose(ByVal Disposing As Boolean)
        ' The class holds nothing to release, so only the flag is set.
        If Not Disposed Then

        End If
        Disposed = True
    End Sub                                    'Dispose

    '''<summary>Dispose</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' do not change this code
        Dispose(True)
        ' If we have no destructor in a inheriting class we dont need this:
        GC.SuppressFinalize(Me)
    End Sub                                    'Dispose
#End Region

End Class 'DsCurve
